''' <summary>One test for each job of the window, through the real form.</summary>
<Collection("frmFrontend")>
Public Class JobTests
    <Fact>
    Public Sub StartLaysOutTheDesignerDefaults()
        Using Form = Shown()
            Dim All = Anchors(Form)
            Assert.Equal(10, All.Count)
            Assert.Equal(0, CInt(Part(All(0), "Position")))
            Assert.Equal(235, CInt(Part(All(9), "Position")))
            ' The eight inner anchors are expected on the 6 dB grid from -42 to 0, and the top
            ' anchor at row 235, the last row of the 236-row default bar.
            Assert.Equal({"-42", "-36", "-30", "-24", "-18", "-12", "-6", "0"}, All.Skip(1).Take(8).Select(Function(A) CStr(Part(A, "dBV"))))
            Assert.False(CType(Member(Form, "btnExport"), Button).Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub BarSizeAndZoomResizeTheWindow()
        Using Form = Shown()
            Dim Height = Form.Height, Width = Form.Width
            Type(Form, "tbHeight", "100")
            ' The window should change by zoom times the change in bar size: at zoom 2, going from
            ' 236 to 100 rows shrinks it by 2 * 136 = 272 pixels.
            Assert.Equal(Height + 2 * 100 - 2 * 236, Form.Height)
            Assert.Equal(99, CInt(Part(Anchors(Form).Last(), "Position")))
            Type(Form, "tbWidth", "10")
            Assert.Equal(Width + 2 * 10 - 2 * 7, Form.Width)
            ' Setting the zoom directly, without Enter, is expected to resize the window by
            ' itself.
            CType(Member(Form, "nudZoom"), NumericUpDown).Value = 3
            Assert.Equal(Height + 3 * 100 - 2 * 236, Form.Height)
            Assert.Equal(Width + 3 * 10 - 2 * 7, Form.Width)
        End Using
    End Sub

    <Fact>
    Public Sub RangeAndGridMoveTheAnchors()
        Using Form = Shown()
            Type(Form, "tbAnchorGrid", "12")
            ' A 12 dB grid on the default range keeps only -36, -24, -12 and 0 between the two
            ' ends.
            Assert.Equal({"-36", "-24", "-12", "0"}, Anchors(Form).Select(Function(A) CStr(Part(A, "dBV"))).Skip(1).Take(4))
            Type(Form, "tbDbTop", "10")
            Type(Form, "tbDbBottom", "-30")
            Dim All = Anchors(Form)
            Assert.Equal(5, All.Count)
            For Each dB In {-24, -12, 0}
                Dim Anchor = All.Single(Function(A) CStr(Part(A, "dBV")) = dB.ToString())
                ' Over -30..10 dB, a level should sit at (dB + 30) / 40 of 235 rows, allowing one
                ' row for rounding; for example, -12 dB gives 105.75, so 104.75 to 106.75.
                Assert.InRange(CInt(Part(Anchor, "Position")), (dB + 30) * 235 / 40 - 1, (dB + 30) * 235 / 40 + 1)
            Next
            Type(Form, "tbDbBottom", "-48")
            ' Lowering the bottom to -48 brings back the -36 anchor: four inner anchors and two
            ' ends.
            Assert.Equal(6, Anchors(Form).Count)
            Assert.Equal("-36", Part(Anchors(Form)(1), "dBV"))
            Type(Form, "tbAnchorGrid", "0")
            ' A grid of 0 leaves only the two end anchors.
            Assert.Equal(2, Anchors(Form).Count)
        End Using
    End Sub

    <Fact>
    Public Sub AnchorColoursFillTheBarAndGateTheExport()
        Using Form = Shown()
            Dim Export As Button = Member(Form, "btnExport")
            ClickAnchor(Form, 9, Color.FromArgb(255, 130, 7))
            ' The picked colour is stored cut down to 5-6-5 precision: 255 And &HF8 = 248, 130 And
            ' &HFC = 128, 7 And &HF8 = 0.
            Assert.Equal(Color.FromArgb(248, 128, 0), Part(Anchors(Form)(9), "Color"))
            ' With only the top anchor coloured, no gradient exists yet, so Colors stays Nothing.
            Assert.Null(Member(Form, "Colors"))
            ClickAnchor(Form, 0, Color.Blue)
            Dim Colors As Color() = Member(Form, "Colors")
            Assert.Equal(Color.FromArgb(0, 0, 248), Colors(0))
            ' Row 117 lies midway between the orange top and the blue bottom, so it should be a
            ' true mix of red and blue.
            Assert.InRange(Colors(117).R, 1, 247)
            Assert.InRange(Colors(117).B, 1, 247)
            Assert.True(Export.Enabled)
            ' A right click clears the bottom colour, which takes the gradient away again and
            ' disables the export.
            ClickAnchor(Form, 0)
            Assert.False(Part(Anchors(Form)(0), "ColorSet"))
            Assert.Null(Member(Form, "Colors"))
            Assert.False(Export.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub NewLayoutKeepsEachColourOnItsAnchor()
        Using Form = Shown()
            ClickAnchor(Form, 4, Color.Lime)
            ClickAnchor(Form, 9, Color.Red)
            ' The zoom change builds a new layout, and each colour must stay on its dBV, not on
            ' its index or row.
            CType(Member(Form, "nudZoom"), NumericUpDown).Value = 3
            Dim All = Anchors(Form)
            Assert.Equal("-24", Part(All(4), "dBV"))
            ' Lime keeps 252 green, because 255 And &HFC = 252.
            Assert.Equal(Color.FromArgb(0, 252, 0), Part(All(4), "Color"))
            Assert.False(Part(All(3), "ColorSet"))
            Assert.False(Part(All(5), "ColorSet"))
            Assert.True(Part(All(9), "ColorSet"))
        End Using
    End Sub

    <Fact>
    Public Sub GammaRecoloursTheGradient()
        Using Form = Shown()
            ClickAnchor(Form, 0, Color.Black)
            ClickAnchor(Form, 9, Color.White)
            Dim Before As Color() = Member(Form, "Colors")
            Type(Form, "tbGradientGamma", "1")
            Dim After As Color() = Member(Form, "Colors")
            Assert.Equal(CByte(160), Before(100).R)
            ' With gamma 1 the blend is linear: 248 * 100 \ 235 = 105, and 105 And &HF8 = 104,
            ' unlike the 160 given by the default gamma.
            Assert.Equal(CByte(((248 * 100) \ 235) And &HF8), After(100).R)
        End Using
    End Sub

    <Fact>
    Public Sub ScaleShadesTheTickRows()
        Using Form = Shown()
            ColourBothEnds(Form)
            SwitchScale(Form, True)
            Type(Form, "tbScaleGrid", "12")
            Type(Form, "tbScaleAlpha", "300")
            ' An alpha above 255 is clamped to 255.
            Assert.Equal(255, CInt(Member(Form, "ScaleAlpha")))
            Type(Form, "tbScaleAlpha", "255")
            AnswerColorDialog(Form, Color.Lime)
            Run(Form, "pbScaleColor_Click", Nothing, EventArgs.Empty)
            Assert.Equal(Color.FromArgb(255, Color.Lime), Member(Form, "ScaleColor"))
            Dim Ticks As List(Of Integer) = Member(Form, "Scales")
            Dim Words = WordLines(Export(Form)).SelectMany(Function(L) L.Split({","c}, StringSplitOptions.RemoveEmptyEntries)).Select(Function(W) W.Trim()).ToArray()
            Assert.Equal(4, Ticks.Count)
            For Each Row In Ticks
                ' Export lists the rows from the top down, 7 words per row at the default width,
                ' so row R starts at word (235 - R) * 7. At alpha 255 each tick row is solid lime,
                ' 0x07E0.
                Assert.Equal(Enumerable.Repeat("0x07E0", 7), Words.Skip((235 - Row) * 7).Take(7))
            Next
            Type(Form, "tbScaleGrid", "0")
            ' Ticks holds the list read earlier, so this checks that Scales is cleared in place
            ' rather than replaced.
            Assert.Empty(Ticks)
            SwitchScale(Form, False)
            Assert.Empty(Ticks)
            Assert.DoesNotContain("0x07E0", Export(Form))
        End Using
    End Sub

    <Fact>
    Public Sub NewHeightRebuildsTheScaleTicks()
        Using Form = Shown()
            ColourBothEnds(Form)
            SwitchScale(Form, True)
            Type(Form, "tbHeight", "100")
            Dim Ticks As List(Of Integer) = Member(Form, "Scales")
            Assert.Equal(8, Ticks.Count)
            For Each Row In Ticks
                ' In a 100-row bar, row 0 maps to -46 dB and row 99 to 2 dB. Each tick must land
                ' within half a dB of a multiple of 6, and never on an end row.
                Dim dB = -46 + Row * 48 / 99
                Assert.InRange(Row, 1, 98)
                Assert.InRange(dB - Math.Round(dB / 6) * 6, -0.5, 0.5)
            Next
            Dim Panel As Panel = Member(Form, "pnlPreview")
            Using Canvas As New Bitmap(Panel.Width, Panel.Height), G = Graphics.FromImage(Canvas)
                ' Painting after the height change must still work, and the export must still
                ' complete afterwards.
                Run(Form, "pnlPreview_Paint", Panel, New PaintEventArgs(G, Panel.ClientRectangle))
            End Using
            Assert.EndsWith("};" & vbCrLf, Export(Form))
        End Using
    End Sub

    <Fact>
    Public Sub ExportPutsTheBarOnTheClipboard()
        Using Form = Shown()
            ColourBothEnds(Form)
            Dim Text = Export(Form)
            Assert.StartsWith("static const uint16_t barcolors[ITEM_WIDTH * BAR_HEIGHT] = {" & vbCrLf, Text)
            Assert.EndsWith(vbCrLf & "};" & vbCrLf, Text)
            Dim Lines = WordLines(Text)
            ' 236 rows of 7 words are 1652 words, which makes 103 full lines of 16 and a last line
            ' of 4.
            Assert.Equal(104, Lines.Length)
            Assert.All(Lines.Take(103), Sub(L) Assert.Matches("^\t(0x[0-9A-F]{4}, ){15}0x[0-9A-F]{4},$", L))
            ' The first line starts with the seven red words of the top row, followed by the next
            ' row.
            Assert.StartsWith(vbTab & String.Join(", ", Enumerable.Repeat("0xF800", 7)) & ", 0x", Lines(0))
            ' The last line holds the final four blue bottom words and has no trailing comma.
            Assert.Equal(vbTab & String.Join(", ", Enumerable.Repeat("0x001F", 4)), Lines(103))
        End Using
    End Sub

    <Fact>
    Public Sub TextThatIsNoNumberIsRefused()
        Using Form = Shown()
            Dim Box As TextBox = Member(Form, "tbHeight")
            ' Text that is not a number marks the box red and leaves BarHeight at its old 236.
            Type(Form, "tbHeight", "abc")
            Assert.Equal(Color.Red, Box.BackColor)
            Assert.Equal(236, CInt(Member(Form, "BarHeight")))
            ' Leaving the box restores the last valid value and its normal background.
            Run(Form, "tbHeight_Leave", Box, EventArgs.Empty)
            Assert.Equal("236", Box.Text)
            Assert.Equal(SystemColors.Window, Box.BackColor)
        End Using
    End Sub
End Class
