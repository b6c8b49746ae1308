''' <summary>The rules that the jobs rest on, where a fault would hide behind a job's test.</summary>
<Collection("frmFrontend")>
Public Class RuleTests
    ''' <summary>
    ''' GridPos looks for a multiple of 6 in [P1, P2) and moves the mark to the previous row when
    ''' that row lies closer.
    ''' </summary>
    <Theory>
    <InlineData(-42.0, -41.8, True, 19)>
    <InlineData(-42.118, -41.915, True, 20)>
    <InlineData(-42.3, -42.0, False, 20)>
    <InlineData(-41.1, -40.9, False, 20)>
    Public Sub GridPosAtAGridBoundary(P1 As Double, P2 As Double, Found As Boolean, Row As Integer)
        Using Form = Shown()
            Dim Args() As Object = {6, P1, P2, 20}
            Assert.Equal(Found, CBool(Run(Form, "GridPos", Args)))
            Assert.Equal(Row, CInt(Args(3)))
        End Using
    End Sub

    <Fact>
    Public Sub ColorWordPacksRedGreenAndBlue()
        Using Form = Shown()
            Dim Colors(235) As Color
            Colors(235) = Color.FromArgb(255, 3, 7)
            Colors(234) = Color.FromArgb(7, 255, 7)
            Colors(233) = Color.FromArgb(8, 4, 255)
            GetType(frmFrontend).GetField("Colors", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(Form, Colors)
            Assert.Equal({"0xF800", "0x07E0", "0x083F"}, {0, 1, 2}.Select(Function(Y) CStr(Run(Form, "ColorWord", 0, Y))))
        End Using
    End Sub

    <Fact>
    Public Sub ExportOfAnExactMultipleOf16EndsWithoutAComma()
        Using Form = Shown()
            ColourBothEnds(Form)
            Type(Form, "tbWidth", "8")
            Dim Lines = WordLines(Export(Form))
            Assert.Equal(118, Lines.Length)
            Assert.EndsWith(",", Lines(116))
            Assert.Matches("^\t(0x[0-9A-F]{4}, ){15}0x[0-9A-F]{4}$", Lines(117))
        End Using
    End Sub
End Class
