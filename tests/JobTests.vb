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
End Class
