<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.txtFormel = New System.Windows.Forms.TextBox()
        Me.lblFormel = New System.Windows.Forms.Label()
        Me.lstIntelliSense = New System.Windows.Forms.ListBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.cmdSprache = New System.Windows.Forms.ComboBox()
        Me.Chart1 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.chkEinheit = New System.Windows.Forms.CheckBox()
        Me.ListAnglo = New System.Windows.Forms.ListView()
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ListMetrisch = New System.Windows.Forms.ListView()
        Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.BoxGeometrie = New System.Windows.Forms.GroupBox()
        Me.txtGeo_f = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtGeo_e = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmbGeoEinheiten = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtGeo_d = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtGeo_c = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtGeo_b = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtGeo_a = New System.Windows.Forms.TextBox()
        Me.lblGeo_a = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.cmdSettings = New System.Windows.Forms.Button()
        Me.picGeo = New System.Windows.Forms.PictureBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.mnuContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuSprache = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFunktion = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuFunctions = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuConstants = New System.Windows.Forms.ToolStripMenuItem()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BoxGeometrie.SuspendLayout()
        CType(Me.picGeo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuContext.SuspendLayout()
        Me.mnuFunktion.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtFormel
        '
        Me.txtFormel.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFormel.Location = New System.Drawing.Point(222, 1)
        Me.txtFormel.Name = "txtFormel"
        Me.txtFormel.Size = New System.Drawing.Size(1054, 35)
        Me.txtFormel.TabIndex = 0
        '
        'lblFormel
        '
        Me.lblFormel.AutoSize = True
        Me.lblFormel.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.lblFormel.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFormel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFormel.Location = New System.Drawing.Point(4, 55)
        Me.lblFormel.Name = "lblFormel"
        Me.lblFormel.Size = New System.Drawing.Size(28, 30)
        Me.lblFormel.TabIndex = 4
        Me.lblFormel.Text = "="
        '
        'lstIntelliSense
        '
        Me.lstIntelliSense.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstIntelliSense.FormattingEnabled = True
        Me.lstIntelliSense.ItemHeight = 21
        Me.lstIntelliSense.Location = New System.Drawing.Point(222, 55)
        Me.lstIntelliSense.Name = "lstIntelliSense"
        Me.lstIntelliSense.Size = New System.Drawing.Size(1093, 46)
        Me.lstIntelliSense.TabIndex = 5
        Me.lstIntelliSense.Visible = False
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(1237, 485)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(97, 29)
        Me.Button2.TabIndex = 6
        Me.Button2.Text = "Update"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'cmdSprache
        '
        Me.cmdSprache.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmdSprache.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSprache.FormattingEnabled = True
        Me.cmdSprache.Location = New System.Drawing.Point(1237, 520)
        Me.cmdSprache.Name = "cmdSprache"
        Me.cmdSprache.Size = New System.Drawing.Size(244, 29)
        Me.cmdSprache.TabIndex = 10
        Me.cmdSprache.Visible = False
        '
        'Chart1
        '
        Me.Chart1.BorderlineColor = System.Drawing.Color.Black
        ChartArea1.Name = "ChartArea1"
        Me.Chart1.ChartAreas.Add(ChartArea1)
        Legend1.Name = "Legend1"
        Me.Chart1.Legends.Add(Legend1)
        Me.Chart1.Location = New System.Drawing.Point(596, 132)
        Me.Chart1.Name = "Chart1"
        Series1.ChartArea = "ChartArea1"
        Series1.Legend = "Legend1"
        Series1.Name = "Series1"
        Me.Chart1.Series.Add(Series1)
        Me.Chart1.Size = New System.Drawing.Size(523, 329)
        Me.Chart1.TabIndex = 13
        Me.Chart1.Text = "Chart1"
        '
        'chkEinheit
        '
        Me.chkEinheit.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkEinheit.AutoSize = True
        Me.chkEinheit.Location = New System.Drawing.Point(1260, 456)
        Me.chkEinheit.Name = "chkEinheit"
        Me.chkEinheit.Size = New System.Drawing.Size(29, 23)
        Me.chkEinheit.TabIndex = 17
        Me.chkEinheit.Text = "kg"
        Me.chkEinheit.UseVisualStyleBackColor = True
        Me.chkEinheit.Visible = False
        '
        'ListAnglo
        '
        Me.ListAnglo.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader7})
        Me.ListAnglo.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListAnglo.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ListAnglo.Location = New System.Drawing.Point(2, 467)
        Me.ListAnglo.Name = "ListAnglo"
        Me.ListAnglo.OwnerDraw = True
        Me.ListAnglo.Size = New System.Drawing.Size(667, 247)
        Me.ListAnglo.TabIndex = 21
        Me.ListAnglo.UseCompatibleStateImageBehavior = False
        Me.ListAnglo.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Value"
        Me.ColumnHeader7.Width = 500
        '
        'ListMetrisch
        '
        Me.ListMetrisch.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader8})
        Me.ListMetrisch.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListMetrisch.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ListMetrisch.Location = New System.Drawing.Point(2, 97)
        Me.ListMetrisch.Name = "ListMetrisch"
        Me.ListMetrisch.OwnerDraw = True
        Me.ListMetrisch.Size = New System.Drawing.Size(588, 283)
        Me.ListMetrisch.TabIndex = 22
        Me.ListMetrisch.UseCompatibleStateImageBehavior = False
        Me.ListMetrisch.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Value"
        Me.ColumnHeader8.Width = 500
        '
        'BoxGeometrie
        '
        Me.BoxGeometrie.Controls.Add(Me.txtGeo_f)
        Me.BoxGeometrie.Controls.Add(Me.Label6)
        Me.BoxGeometrie.Controls.Add(Me.txtGeo_e)
        Me.BoxGeometrie.Controls.Add(Me.Label5)
        Me.BoxGeometrie.Controls.Add(Me.cmbGeoEinheiten)
        Me.BoxGeometrie.Controls.Add(Me.Label4)
        Me.BoxGeometrie.Controls.Add(Me.txtGeo_d)
        Me.BoxGeometrie.Controls.Add(Me.Label3)
        Me.BoxGeometrie.Controls.Add(Me.txtGeo_c)
        Me.BoxGeometrie.Controls.Add(Me.Label2)
        Me.BoxGeometrie.Controls.Add(Me.txtGeo_b)
        Me.BoxGeometrie.Controls.Add(Me.Label1)
        Me.BoxGeometrie.Controls.Add(Me.txtGeo_a)
        Me.BoxGeometrie.Controls.Add(Me.lblGeo_a)
        Me.BoxGeometrie.Location = New System.Drawing.Point(17, 174)
        Me.BoxGeometrie.Name = "BoxGeometrie"
        Me.BoxGeometrie.Size = New System.Drawing.Size(297, 312)
        Me.BoxGeometrie.TabIndex = 25
        Me.BoxGeometrie.TabStop = False
        Me.BoxGeometrie.Text = "BoxGeometrie"
        Me.BoxGeometrie.Visible = False
        '
        'txtGeo_f
        '
        Me.txtGeo_f.Location = New System.Drawing.Point(61, 212)
        Me.txtGeo_f.Name = "txtGeo_f"
        Me.txtGeo_f.Size = New System.Drawing.Size(222, 20)
        Me.txtGeo_f.TabIndex = 13
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(11, 213)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(13, 13)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "b"
        '
        'txtGeo_e
        '
        Me.txtGeo_e.Location = New System.Drawing.Point(61, 186)
        Me.txtGeo_e.Name = "txtGeo_e"
        Me.txtGeo_e.Size = New System.Drawing.Size(222, 20)
        Me.txtGeo_e.TabIndex = 11
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(11, 187)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(33, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "alpha"
        '
        'cmbGeoEinheiten
        '
        Me.cmbGeoEinheiten.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGeoEinheiten.FormattingEnabled = True
        Me.cmbGeoEinheiten.Items.AddRange(New Object() {"m; m" & Global.Microsoft.VisualBasic.ChrW(178) & "; m" & Global.Microsoft.VisualBasic.ChrW(179), "mm; mm" & Global.Microsoft.VisualBasic.ChrW(178) & "; mm" & Global.Microsoft.VisualBasic.ChrW(179), "cm; cm" & Global.Microsoft.VisualBasic.ChrW(178) & "; cm" & Global.Microsoft.VisualBasic.ChrW(179), "km; km" & Global.Microsoft.VisualBasic.ChrW(178) & "; km" & Global.Microsoft.VisualBasic.ChrW(179)})
        Me.cmbGeoEinheiten.Location = New System.Drawing.Point(64, 22)
        Me.cmbGeoEinheiten.Name = "cmbGeoEinheiten"
        Me.cmbGeoEinheiten.Size = New System.Drawing.Size(219, 21)
        Me.cmbGeoEinheiten.TabIndex = 9
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 23)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(51, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Einheiten"
        '
        'txtGeo_d
        '
        Me.txtGeo_d.Location = New System.Drawing.Point(61, 138)
        Me.txtGeo_d.Name = "txtGeo_d"
        Me.txtGeo_d.Size = New System.Drawing.Size(222, 20)
        Me.txtGeo_d.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 139)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(13, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "u"
        '
        'txtGeo_c
        '
        Me.txtGeo_c.Location = New System.Drawing.Point(61, 112)
        Me.txtGeo_c.Name = "txtGeo_c"
        Me.txtGeo_c.Size = New System.Drawing.Size(222, 20)
        Me.txtGeo_c.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 113)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(14, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "A"
        '
        'txtGeo_b
        '
        Me.txtGeo_b.Location = New System.Drawing.Point(61, 86)
        Me.txtGeo_b.Name = "txtGeo_b"
        Me.txtGeo_b.Size = New System.Drawing.Size(222, 20)
        Me.txtGeo_b.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 87)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(13, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "d"
        '
        'txtGeo_a
        '
        Me.txtGeo_a.Location = New System.Drawing.Point(61, 60)
        Me.txtGeo_a.Name = "txtGeo_a"
        Me.txtGeo_a.Size = New System.Drawing.Size(222, 20)
        Me.txtGeo_a.TabIndex = 1
        '
        'lblGeo_a
        '
        Me.lblGeo_a.AutoSize = True
        Me.lblGeo_a.Location = New System.Drawing.Point(11, 61)
        Me.lblGeo_a.Name = "lblGeo_a"
        Me.lblGeo_a.Size = New System.Drawing.Size(10, 13)
        Me.lblGeo_a.TabIndex = 0
        Me.lblGeo_a.Text = "r"
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"Standard", "Geometrie"})
        Me.ComboBox1.Location = New System.Drawing.Point(1237, 555)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(286, 29)
        Me.ComboBox1.TabIndex = 27
        Me.ComboBox1.Visible = False
        '
        'cmdSettings
        '
        Me.cmdSettings.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdSettings.FlatAppearance.BorderSize = 0
        Me.cmdSettings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdSettings.Font = New System.Drawing.Font("Segoe MDL2 Assets", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSettings.Location = New System.Drawing.Point(38, 1)
        Me.cmdSettings.Name = "cmdSettings"
        Me.cmdSettings.Size = New System.Drawing.Size(30, 30)
        Me.cmdSettings.TabIndex = 28
        Me.cmdSettings.Text = Global.Microsoft.VisualBasic.ChrW(57621)
        Me.cmdSettings.UseVisualStyleBackColor = True
        '
        'picGeo
        '
        Me.picGeo.BackColor = System.Drawing.Color.White
        Me.picGeo.Location = New System.Drawing.Point(320, 174)
        Me.picGeo.Name = "picGeo"
        Me.picGeo.Size = New System.Drawing.Size(541, 263)
        Me.picGeo.TabIndex = 26
        Me.picGeo.TabStop = False
        Me.picGeo.Visible = False
        '
        'Button3
        '
        Me.Button3.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Button3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button3.FlatAppearance.BorderSize = 0
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.Font = New System.Drawing.Font("Segoe MDL2 Assets", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.Location = New System.Drawing.Point(2, 1)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(30, 30)
        Me.Button3.TabIndex = 23
        Me.Button3.Text = Global.Microsoft.VisualBasic.ChrW(59267)
        Me.Button3.UseVisualStyleBackColor = True
        '
        'mnuContext
        '
        Me.mnuContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSprache})
        Me.mnuContext.Name = "mnuContext"
        Me.mnuContext.Size = New System.Drawing.Size(117, 26)
        '
        'mnuSprache
        '
        Me.mnuSprache.Name = "mnuSprache"
        Me.mnuSprache.Size = New System.Drawing.Size(116, 22)
        Me.mnuSprache.Text = "Sprache"
        '
        'mnuFunktion
        '
        Me.mnuFunktion.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFunctions, Me.mnuConstants})
        Me.mnuFunktion.Name = "mnuFunktion"
        Me.mnuFunktion.Size = New System.Drawing.Size(135, 48)
        '
        'mnuFunctions
        '
        Me.mnuFunctions.Name = "mnuFunctions"
        Me.mnuFunctions.Size = New System.Drawing.Size(134, 22)
        Me.mnuFunctions.Text = "Funktionen"
        '
        'mnuConstants
        '
        Me.mnuConstants.Name = "mnuConstants"
        Me.mnuConstants.Size = New System.Drawing.Size(134, 22)
        Me.mnuConstants.Text = "Konstanten"
        '
        'Button1
        '
        Me.Button1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button1.FlatAppearance.BorderSize = 0
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Font = New System.Drawing.Font("Segoe UI", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(157, 1)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(59, 30)
        Me.Button1.TabIndex = 30
        Me.Button1.Text = "+ f(x)"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button4.FlatAppearance.BorderSize = 0
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button4.Font = New System.Drawing.Font("Segoe UI", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button4.Location = New System.Drawing.Point(92, 1)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(59, 30)
        Me.Button4.TabIndex = 31
        Me.Button4.Text = "C"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(1416, 743)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.cmdSettings)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.picGeo)
        Me.Controls.Add(Me.BoxGeometrie)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.ListMetrisch)
        Me.Controls.Add(Me.ListAnglo)
        Me.Controls.Add(Me.chkEinheit)
        Me.Controls.Add(Me.Chart1)
        Me.Controls.Add(Me.cmdSprache)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.lstIntelliSense)
        Me.Controls.Add(Me.lblFormel)
        Me.Controls.Add(Me.txtFormel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.Text = "Form1"
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BoxGeometrie.ResumeLayout(False)
        Me.BoxGeometrie.PerformLayout()
        CType(Me.picGeo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuContext.ResumeLayout(False)
        Me.mnuFunktion.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtFormel As System.Windows.Forms.TextBox
    Friend WithEvents lblFormel As System.Windows.Forms.Label
    Friend WithEvents lstIntelliSense As System.Windows.Forms.ListBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents cmdSprache As System.Windows.Forms.ComboBox
    Friend WithEvents Chart1 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents chkEinheit As System.Windows.Forms.CheckBox
    Friend WithEvents ListAnglo As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ListMetrisch As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents BoxGeometrie As System.Windows.Forms.GroupBox
    Friend WithEvents txtGeo_d As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtGeo_c As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtGeo_b As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtGeo_a As System.Windows.Forms.TextBox
    Friend WithEvents lblGeo_a As System.Windows.Forms.Label
    Friend WithEvents cmbGeoEinheiten As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtGeo_f As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtGeo_e As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents picGeo As System.Windows.Forms.PictureBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents cmdSettings As System.Windows.Forms.Button
    Friend WithEvents mnuContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuSprache As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFunktion As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuFunctions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuConstants As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button

End Class
