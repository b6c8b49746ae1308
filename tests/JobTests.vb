''' <summary>One test for each job of the window, through the real form.</summary>
<Collection("frmFrontend")>
Public Class JobTests
    <Fact>
    Public Sub StartLaysOutTheDesignerDefaults()
        Using Form = Shown()
            Dim All = Anchors(Form)
            Assert.Equal(10, All.Count)
            Assert.Equal(0, Part(All(0), "Position"))
            Assert.Equal(235, Part(All(9), "Position"))
            Assert.Equal({"-42", "-36", "-30", "-24", "-18", "-12", "-6", "0"}, All.Skip(1).Take(8).Select(Function(A) CStr(Part(A, "dBV"))))
            Assert.False(CType(Member(Form, "btnExport"), Button).Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub NewLayoutKeepsEachColourOnItsAnchor()
        Using Form = Shown()
            ClickAnchor(Form, 4, Color.Lime)
            ClickAnchor(Form, 9, Color.Red)
            CType(Member(Form, "nudZoom"), NumericUpDown).Value = 3
            Dim All = Anchors(Form)
            Assert.Equal("-24", Part(All(4), "dBV"))
            Assert.Equal(Color.FromArgb(0, 252, 0), Part(All(4), "Color"))
            Assert.False(Part(All(3), "ColorSet"))
            Assert.False(Part(All(5), "ColorSet"))
            Assert.True(Part(All(9), "ColorSet"))
        End Using
    End Sub

    <Fact>
    Public Sub NewHeightRebuildsTheScaleTicks()
        Using Form = Shown()
            ClickAnchor(Form, 0, Color.Blue)
            ClickAnchor(Form, 9, Color.Red)
            CType(Member(Form, "cbShowScale"), CheckBox).Checked = True
            Run(Form, "cbShowScale_Click", Nothing, EventArgs.Empty)
            Type(Form, "tbHeight", "100")
            Dim Ticks As List(Of Integer) = Member(Form, "Scales")
            Assert.Equal(8, Ticks.Count)
            For Each Row In Ticks
                Dim dB = -46 + Row * 48 / 99
                Assert.InRange(Row, 1, 98)
                Assert.InRange(dB - Math.Round(dB / 6) * 6, -0.5, 0.5)
            Next
            Dim Panel As Panel = Member(Form, "pnlPreview")
            Using Canvas As New Bitmap(Panel.Width, Panel.Height), G = Graphics.FromImage(Canvas)
                Run(Form, "pnlPreview_Paint", Panel, New PaintEventArgs(G, Panel.ClientRectangle))
            End Using
            Assert.EndsWith("};" & vbCrLf, Export(Form))
        End Using
    End Sub

    <Fact>
    Public Sub AnchorColoursFillTheBarAndGateTheExport()
        Using Form = Shown()
            Dim Export As Button = Member(Form, "btnExport")
            ClickAnchor(Form, 9, Color.FromArgb(255, 130, 7))
            Assert.Equal(Color.FromArgb(248, 128, 0), Part(Anchors(Form)(9), "Color"))
            Assert.Null(Member(Form, "Colors"))
            ClickAnchor(Form, 0, Color.Blue)
            Dim Colors As Color() = Member(Form, "Colors")
            Assert.Equal(Color.FromArgb(0, 0, 248), Colors(0))
            Assert.InRange(Colors(117).R, 1, 247)
            Assert.InRange(Colors(117).B, 1, 247)
            Assert.True(Export.Enabled)
            ClickAnchor(Form, 0)
            Assert.False(Part(Anchors(Form)(0), "ColorSet"))
            Assert.Null(Member(Form, "Colors"))
            Assert.False(Export.Enabled)
        End Using
    End Sub
End Class
