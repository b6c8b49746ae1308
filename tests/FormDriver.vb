''' <summary>
''' Drives the real frmFrontend as the program does: shown with its designer defaults, typed into
''' with Enter, clicked in the preview, exported through the button. Private members are reached
''' by reflection.
''' </summary>
Module FormDriver
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

    Function Shown() As frmFrontend
        ' The designer defaults are German ("0,5").
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Dim Form As New frmFrontend()
        Form.Show()
        Application.DoEvents()
        Return Form
    End Function

    ''' <summary>A private field, or a designer control (those are properties).</summary>
    Function Member(Target As Object, Name As String) As Object
        Dim Field = Target.GetType().GetField(Name, Flags)
        If Field IsNot Nothing Then Return Field.GetValue(Target)
        Return Target.GetType().GetProperty(Name, Flags).GetValue(Target, Nothing)
    End Function

    Function Run(Form As frmFrontend, Name As String, ParamArray Args() As Object) As Object
        Return GetType(frmFrontend).GetMethod(Name, Flags).Invoke(Form, Args)
    End Function

    Sub Type(Form As frmFrontend, Box As String, Text As String)
        Dim TB As TextBox = Member(Form, Box)
        TB.Text = Text
        Run(Form, Box & "_KeyPress", TB, New KeyPressEventArgs(ControlChars.Cr))
    End Sub

    ''' <summary>Presets the colour dialog and presses its OK once it is open.</summary>
    Sub AnswerColorDialog(Form As frmFrontend, Pick As Color)
        CType(Member(Form, "dlgColor"), ColorDialog).Color = Pick
        Dim T As New Timer With {.Interval = 200}
        AddHandler T.Tick, Sub()
                               For Each Open As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                   If Open IsNot Form Then
                                       T.Stop()
                                       Open.DialogResult = DialogResult.OK
                                   End If
                               Next
                           End Sub
        T.Start()
    End Sub

    ''' <summary>A left click that picks Pick in the dialog, or a right click without Pick.</summary>
    Sub Click(Form As frmFrontend, X As Integer, Y As Integer, Optional Pick As Color = Nothing)
        If Not Pick.IsEmpty Then AnswerColorDialog(Form, Pick)
        Dim Button = If(Pick.IsEmpty, MouseButtons.Right, MouseButtons.Left)
        Run(Form, "pnlPreview_MouseClick", Member(Form, "pnlPreview"), New MouseEventArgs(Button, 1, X, Y, 0))
    End Sub

    ''' <summary>Clicks the marker of anchor Index: a square at either end, else a circle.</summary>
    Sub ClickAnchor(Form As frmFrontend, Index As Integer, Optional Pick As Color = Nothing)
        Dim Zoom As Integer = Member(Form, "Zoom"), Height As Integer = Member(Form, "BarHeight")
        Dim BaseLineX = Zoom * CInt(Member(Form, "BarWidth"))
        Dim Last = Anchors(Form).Count - 1
        If Index = 0 Then
            Click(Form, BaseLineX + 54, Zoom * Height - 5, Pick)
        ElseIf Index = Last Then
            Click(Form, BaseLineX + 54, 5, Pick)
        Else
            Click(Form, BaseLineX + 41, Zoom * Height - 1 - Zoom * Part(Anchors(Form)(Index), "Position"), Pick)
        End If
    End Sub

    Function Anchors(Form As frmFrontend) As List(Of Object)
        Return CType(Member(Form, "Anchors"), IEnumerable).Cast(Of Object)().ToList()
    End Function

    ''' <summary>A field of one AnchorPoint: Position, Color, ColorSet or dBV.</summary>
    Function Part(Anchor As Object, Name As String) As Object
        Return Anchor.GetType().GetField(Name, Flags).GetValue(Anchor)
    End Function

    Function Export(Form As frmFrontend) As String
        CType(Member(Form, "btnExport"), Button).PerformClick()
        Return Clipboard.GetText()
    End Function

    ''' <summary>The lines of words in an export, between its first line and "};".</summary>
    Function WordLines(Text As String) As String()
        Dim Lines = Text.Split({vbCrLf}, StringSplitOptions.None)
        Return Lines.Skip(1).Take(Lines.Length - 3).ToArray()
    End Function

    ''' <summary>Colours the bottom square blue and the top square red.</summary>
    Sub ColourBothEnds(Form As frmFrontend)
        ClickAnchor(Form, 0, Color.Blue)
        ClickAnchor(Form, Anchors(Form).Count - 1, Color.Red)
    End Sub

    ''' <summary>Ticks or unticks "Skala einblenden" as a click on it does.</summary>
    Sub SwitchScale(Form As frmFrontend, Checked As Boolean)
        Dim Box As CheckBox = Member(Form, "cbShowScale")
        Box.Checked = Checked
        Run(Form, "cbShowScale_Click", Box, EventArgs.Empty)
    End Sub
End Module
