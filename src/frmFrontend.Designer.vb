<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFrontend
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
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

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        gbDisplayParams = New GroupBox()
        Label16 = New Label()
        tbGradientGamma = New TextBox()
        Label15 = New Label()
        Label14 = New Label()
        Label13 = New Label()
        Label11 = New Label()
        tbDbBottom = New TextBox()
        tbDbTop = New TextBox()
        Label12 = New Label()
        tbScaleAlpha = New TextBox()
        Label10 = New Label()
        pbScaleColor = New PictureBox()
        Label9 = New Label()
        Label8 = New Label()
        tbScaleGrid = New TextBox()
        Label5 = New Label()
        cbShowScale = New CheckBox()
        Label7 = New Label()
        Label6 = New Label()
        Label4 = New Label()
        tbAnchorGrid = New TextBox()
        Label3 = New Label()
        tbWidth = New TextBox()
        tbHeight = New TextBox()
        Label2 = New Label()
        nudZoom = New NumericUpDown()
        Label1 = New Label()
        GroupBox1 = New GroupBox()
        pnlPreview = New Panel()
        dlgColor = New ColorDialog()
        btnExport = New Button()
        gbDisplayParams.SuspendLayout()
        CType(pbScaleColor, ComponentModel.ISupportInitialize).BeginInit()
        CType(nudZoom, ComponentModel.ISupportInitialize).BeginInit()
        GroupBox1.SuspendLayout()
        SuspendLayout()
        ' 
        ' gbDisplayParams
        ' 
        gbDisplayParams.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left
        gbDisplayParams.Controls.Add(Label16)
        gbDisplayParams.Controls.Add(tbGradientGamma)
        gbDisplayParams.Controls.Add(Label15)
        gbDisplayParams.Controls.Add(Label14)
        gbDisplayParams.Controls.Add(Label13)
        gbDisplayParams.Controls.Add(Label11)
        gbDisplayParams.Controls.Add(tbDbBottom)
        gbDisplayParams.Controls.Add(tbDbTop)
        gbDisplayParams.Controls.Add(Label12)
        gbDisplayParams.Controls.Add(tbScaleAlpha)
        gbDisplayParams.Controls.Add(Label10)
        gbDisplayParams.Controls.Add(pbScaleColor)
        gbDisplayParams.Controls.Add(Label9)
        gbDisplayParams.Controls.Add(Label8)
        gbDisplayParams.Controls.Add(tbScaleGrid)
        gbDisplayParams.Controls.Add(Label5)
        gbDisplayParams.Controls.Add(cbShowScale)
        gbDisplayParams.Controls.Add(Label7)
        gbDisplayParams.Controls.Add(Label6)
        gbDisplayParams.Controls.Add(Label4)
        gbDisplayParams.Controls.Add(tbAnchorGrid)
        gbDisplayParams.Controls.Add(Label3)
        gbDisplayParams.Controls.Add(tbWidth)
        gbDisplayParams.Controls.Add(tbHeight)
        gbDisplayParams.Controls.Add(Label2)
        gbDisplayParams.Location = New Point(12, 12)
        gbDisplayParams.Name = "gbDisplayParams"
        gbDisplayParams.Size = New Size(165, 445)
        gbDisplayParams.TabIndex = 0
        gbDisplayParams.TabStop = False
        gbDisplayParams.Text = "Display-Parameter"
        ' 
        ' Label16
        ' 
        Label16.AutoSize = True
        Label16.Location = New Point(6, 152)
        Label16.Name = "Label16"
        Label16.Size = New Size(75, 13)
        Label16.TabIndex = 30
        Label16.Text = "Farbverläufe γ"
        ' 
        ' tbGradientGamma
        ' 
        tbGradientGamma.Location = New Point(84, 149)
        tbGradientGamma.Name = "tbGradientGamma"
        tbGradientGamma.Size = New Size(41, 20)
        tbGradientGamma.TabIndex = 29
        tbGradientGamma.Text = "0,5"
        ' 
        ' Label15
        ' 
        Label15.AutoSize = True
        Label15.Location = New Point(6, 48)
        Label15.Name = "Label15"
        Label15.Size = New Size(60, 13)
        Label15.TabIndex = 28
        Label15.Text = "Wert unten"
        ' 
        ' Label14
        ' 
        Label14.AutoSize = True
        Label14.Location = New Point(6, 22)
        Label14.Name = "Label14"
        Label14.Size = New Size(57, 13)
        Label14.TabIndex = 27
        Label14.Text = "Wert oben"
        ' 
        ' Label13
        ' 
        Label13.AutoSize = True
        Label13.Location = New Point(131, 48)
        Label13.Name = "Label13"
        Label13.Size = New Size(27, 13)
        Label13.TabIndex = 26
        Label13.Text = "dBV"
        ' 
        ' Label11
        ' 
        Label11.AutoSize = True
        Label11.Location = New Point(131, 22)
        Label11.Name = "Label11"
        Label11.Size = New Size(27, 13)
        Label11.TabIndex = 25
        Label11.Text = "dBV"
        ' 
        ' tbDbBottom
        ' 
        tbDbBottom.Location = New Point(84, 45)
        tbDbBottom.Name = "tbDbBottom"
        tbDbBottom.Size = New Size(41, 20)
        tbDbBottom.TabIndex = 24
        tbDbBottom.Text = "-46"
        ' 
        ' tbDbTop
        ' 
        tbDbTop.Location = New Point(84, 19)
        tbDbTop.Name = "tbDbTop"
        tbDbTop.Size = New Size(41, 20)
        tbDbTop.TabIndex = 23
        tbDbTop.Text = "2"
        ' 
        ' Label12
        ' 
        Label12.AutoSize = True
        Label12.Location = New Point(6, 253)
        Label12.Name = "Label12"
        Label12.Size = New Size(64, 13)
        Label12.TabIndex = 22
        Label12.Text = "Skala Alpha"
        ' 
        ' tbScaleAlpha
        ' 
        tbScaleAlpha.Location = New Point(84, 250)
        tbScaleAlpha.Name = "tbScaleAlpha"
        tbScaleAlpha.ReadOnly = True
        tbScaleAlpha.Size = New Size(41, 20)
        tbScaleAlpha.TabIndex = 21
        ' 
        ' Label10
        ' 
        Label10.AutoSize = True
        Label10.Location = New Point(6, 227)
        Label10.Name = "Label10"
        Label10.Size = New Size(64, 13)
        Label10.TabIndex = 16
        Label10.Text = "Skalenfarbe"
        ' 
        ' pbScaleColor
        ' 
        pbScaleColor.BackColor = SystemColors.Control
        pbScaleColor.BorderStyle = BorderStyle.FixedSingle
        pbScaleColor.Location = New Point(84, 224)
        pbScaleColor.Name = "pbScaleColor"
        pbScaleColor.Size = New Size(41, 20)
        pbScaleColor.TabIndex = 15
        pbScaleColor.TabStop = False
        ' 
        ' Label9
        ' 
        Label9.AutoSize = True
        Label9.Location = New Point(6, 201)
        Label9.Name = "Label9"
        Label9.Size = New Size(53, 13)
        Label9.TabIndex = 14
        Label9.Text = "Strich alle"
        ' 
        ' Label8
        ' 
        Label8.AutoSize = True
        Label8.Location = New Point(131, 201)
        Label8.Name = "Label8"
        Label8.Size = New Size(20, 13)
        Label8.TabIndex = 13
        Label8.Text = "dB"
        ' 
        ' tbScaleGrid
        ' 
        tbScaleGrid.Location = New Point(84, 198)
        tbScaleGrid.Name = "tbScaleGrid"
        tbScaleGrid.ReadOnly = True
        tbScaleGrid.Size = New Size(41, 20)
        tbScaleGrid.TabIndex = 12
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Location = New Point(132, 74)
        Label5.Name = "Label5"
        Label5.Size = New Size(19, 13)
        Label5.TabIndex = 9
        Label5.Text = "Px"
        ' 
        ' cbShowScale
        ' 
        cbShowScale.AutoSize = True
        cbShowScale.CheckAlign = ContentAlignment.MiddleRight
        cbShowScale.Location = New Point(6, 175)
        cbShowScale.Name = "cbShowScale"
        cbShowScale.Size = New Size(108, 17)
        cbShowScale.TabIndex = 11
        cbShowScale.Text = "Skala einblenden"
        cbShowScale.UseVisualStyleBackColor = True
        ' 
        ' Label7
        ' 
        Label7.AutoSize = True
        Label7.Location = New Point(131, 126)
        Label7.Name = "Label7"
        Label7.Size = New Size(20, 13)
        Label7.TabIndex = 10
        Label7.Text = "dB"
        ' 
        ' Label6
        ' 
        Label6.AutoSize = True
        Label6.Location = New Point(131, 100)
        Label6.Name = "Label6"
        Label6.Size = New Size(19, 13)
        Label6.TabIndex = 9
        Label6.Text = "Px"
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Location = New Point(6, 126)
        Label4.Name = "Label4"
        Label4.Size = New Size(74, 13)
        Label4.TabIndex = 8
        Label4.Text = "Farbanker alle"
        ' 
        ' tbAnchorGrid
        ' 
        tbAnchorGrid.Location = New Point(84, 123)
        tbAnchorGrid.Name = "tbAnchorGrid"
        tbAnchorGrid.Size = New Size(41, 20)
        tbAnchorGrid.TabIndex = 7
        tbAnchorGrid.Text = "6"
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(6, 100)
        Label3.Name = "Label3"
        Label3.Size = New Size(34, 13)
        Label3.TabIndex = 6
        Label3.Text = "Breite"
        ' 
        ' tbWidth
        ' 
        tbWidth.Location = New Point(84, 97)
        tbWidth.Name = "tbWidth"
        tbWidth.Size = New Size(41, 20)
        tbWidth.TabIndex = 5
        tbWidth.Text = "7"
        ' 
        ' tbHeight
        ' 
        tbHeight.Location = New Point(84, 71)
        tbHeight.Name = "tbHeight"
        tbHeight.Size = New Size(41, 20)
        tbHeight.TabIndex = 4
        tbHeight.Text = "236"
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Location = New Point(6, 74)
        Label2.Name = "Label2"
        Label2.Size = New Size(33, 13)
        Label2.TabIndex = 3
        Label2.Text = "Höhe"
        ' 
        ' nudZoom
        ' 
        nudZoom.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        nudZoom.Location = New Point(138, 463)
        nudZoom.Maximum = New Decimal(New Integer() {3, 0, 0, 0})
        nudZoom.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        nudZoom.Name = "nudZoom"
        nudZoom.Size = New Size(31, 20)
        nudZoom.TabIndex = 1
        nudZoom.Value = New Decimal(New Integer() {2, 0, 0, 0})
        ' 
        ' Label1
        ' 
        Label1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Label1.AutoSize = True
        Label1.Location = New Point(50, 465)
        Label1.Name = "Label1"
        Label1.Size = New Size(82, 13)
        Label1.TabIndex = 2
        Label1.Text = "Zoom Vorschau"
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        GroupBox1.Controls.Add(pnlPreview)
        GroupBox1.Location = New Point(183, 12)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(86, 500)
        GroupBox1.TabIndex = 1
        GroupBox1.TabStop = False
        GroupBox1.Text = "Vorschau"
        ' 
        ' pnlPreview
        ' 
        pnlPreview.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        pnlPreview.Location = New Point(6, 18)
        pnlPreview.Name = "pnlPreview"
        pnlPreview.Size = New Size(74, 476)
        pnlPreview.TabIndex = 0
        ' 
        ' dlgColor
        ' 
        dlgColor.AnyColor = True
        dlgColor.FullOpen = True
        ' 
        ' btnExport
        ' 
        btnExport.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btnExport.Enabled = False
        btnExport.Location = New Point(12, 489)
        btnExport.Name = "btnExport"
        btnExport.Size = New Size(157, 23)
        btnExport.TabIndex = 2
        btnExport.Text = "Exportiere in Zwischenablage"
        btnExport.UseVisualStyleBackColor = True
        ' 
        ' frmFrontend
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(281, 524)
        Controls.Add(btnExport)
        Controls.Add(GroupBox1)
        Controls.Add(gbDisplayParams)
        Controls.Add(nudZoom)
        Controls.Add(Label1)
        FormBorderStyle = FormBorderStyle.FixedSingle
        Name = "frmFrontend"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Analyzer Designer"
        gbDisplayParams.ResumeLayout(False)
        gbDisplayParams.PerformLayout()
        CType(pbScaleColor, ComponentModel.ISupportInitialize).EndInit()
        CType(nudZoom, ComponentModel.ISupportInitialize).EndInit()
        GroupBox1.ResumeLayout(False)
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents gbDisplayParams As GroupBox
    Friend WithEvents Label10 As Label
    Friend WithEvents pbScaleColor As PictureBox
    Friend WithEvents Label9 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents tbScaleGrid As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents cbShowScale As CheckBox
    Friend WithEvents Label7 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents tbAnchorGrid As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents tbWidth As TextBox
    Friend WithEvents tbHeight As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents nudZoom As NumericUpDown
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents pnlPreview As Panel
    Friend WithEvents dlgColor As ColorDialog
    Friend WithEvents btnExport As Button
    Friend WithEvents Label12 As Label
    Friend WithEvents tbScaleAlpha As TextBox
    Friend WithEvents Label15 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents tbDbBottom As TextBox
    Friend WithEvents tbDbTop As TextBox
    Friend WithEvents Label16 As Label
    Friend WithEvents tbGradientGamma As TextBox
End Class
