''' <summary>
''' Builds a vertical colour bar of BarHeight rows by BarWidth columns, lets the user colour anchor
''' rows placed on a dB grid, previews the bar and copies it to the clipboard as a C array of 16-bit
''' RGB565 words. OnShown reads the starting settings from the controls. Each text box commits on
''' Enter and then reruns the dependent steps: RethinkBarLayout rebuilds Anchors, RethinkScaleLayout
''' fills Scales, RethinkBarColors fills Colors, and pnlPreview_Paint draws the result. Anchors,
''' Colors and Scales count rows from the bottom, while the panel and the export run from the top
''' row down, so both flip the index with BarHeight - 1 - row. Export is enabled only once
''' RethinkBarColors has given every row a colour.
''' </summary>
Public Class frmFrontend

#Region "Datentypen"
    ''' <summary>
    ''' One marker row of the bar. Position counts rows from the bottom (0 is the BottomDb end),
    ''' Color is stored already reduced by RGB565, ColorSet tells whether the user picked a colour,
    ''' and dBV is the label text drawn beside the marker.
    ''' </summary>
    Private Structure AnchorPoint
        Dim Position As Integer
        Dim Color As Color
        Dim ColorSet As Boolean
        Dim dBV As String
    End Structure
#End Region

#Region "Initialisierung"
    ''' <summary>
    ''' Captured once in OnShown from the form and the controls as the designer left them;
    ''' AdjustFormLayout measures every later size change against these values.
    ''' </summary>
    Private DesignedWindowHeight As Integer
    Private DesignedWindowWidth As Integer
    Private DesignedBarHeight As Integer
    Private DesignedBarWidth As Integer
    Private DesignedZoom As Integer

    Private WindowHeight As Integer
    Private WindowWidth As Integer
    Private BarHeight As Integer
    Private BarWidth As Integer
    Private Zoom As Integer
    ''' <summary>
    ''' Row 0 of the bar stands for BottomDb and row BarHeight - 1 for TopDb; the rows in between
    ''' are spaced evenly in dB.
    ''' </summary>
    Private TopDb As Integer
    Private BottomDb As Integer
    Private AnchorGridDb As Integer
    Private GradientGamma As Double

    Private ShowScale As Boolean
    Private ScaleGrid As Integer
    Private ScaleBaseColor As Color
    Private ScaleAlpha As Integer
    Private ScaleColor As Color

    ''' <summary>
    ''' After RethinkBarLayout the list is ordered by rising Position, its first entry sits at row 0
    ''' and its last at row BarHeight - 1.
    ''' </summary>
    Private Anchors As New List(Of AnchorPoint)
    ''' <summary>
    ''' One colour per row, indexed by Position; Nothing whenever fewer than two anchors carry a
    ''' colour, which hides the bar in the preview.
    ''' </summary>
    Private Colors() As Color
    ''' <summary>
    ''' Row positions (counted from the bottom) that get the scale shading; empty while the scale is
    ''' switched off.
    ''' </summary>
    Private Scales As New List(Of Integer)

#End Region

#Region "Methoden"
    Private Sub AdjustFormLayout()
        Dim NewWindowWidth As Integer
        Dim NewWindowHeight As Integer
        ' The window grows by exactly the change in the bar's pixel size. Example: designed zoom
        ' 2, bar width 10 and window width 300, then zoom 3 gives 3*10 - 2*10 + 300 = 310.
        NewWindowWidth = Zoom * BarWidth - DesignedZoom * DesignedBarWidth + DesignedWindowWidth
        NewWindowHeight = Zoom * BarHeight - DesignedZoom * DesignedBarHeight + DesignedWindowHeight
        Size = New Size(NewWindowWidth, NewWindowHeight)
        pnlPreview.Refresh()
    End Sub

    Private Function RGB565(RGB888 As Color) As Color
        ' Drops the low 3, 2 and 3 bits so the colour shown matches what a 16-bit word can hold;
        ' (255, 130, 7) becomes (248, 128, 0).
        Return Color.FromArgb(RGB888.R And &B11111000, RGB888.G And &B11111100, RGB888.B And &B11111000)
    End Function

    Private Function GammaCorrect(Component As Byte) As Byte
        ' Works on the 0..1 range, so for a positive gamma the result stays within 0..255. Example
        ' with gamma 2.0: 128 gives (128/255)^2 * 255 = 64.25, stored as 64. A gamma of 1 leaves
        ' the value unchanged.
        Return Math.Pow(Component / 255, GradientGamma) * 255
    End Function

    ''' <summary>
    ''' Interpolates each channel in integers on the raw colours, then applies gamma, then RGB565.
    ''' Example: red 0 to 255 at distance 5 of 10 gives 1275 \ 10 = 127; with gamma 1 that stays
    ''' 127, and masking leaves 120.
    ''' </summary>
    Private Function GradientColor(C1 As Color, C2 As Color, C1Distance As Integer, TotalDistance As Integer) As Color
        Dim Red, Green, Blue As Byte
        Red = GammaCorrect(((CInt(C2.R) - C1.R) * C1Distance) \ TotalDistance + C1.R)
        Green = GammaCorrect(((CInt(C2.G) - C1.G) * C1Distance) \ TotalDistance + C1.G)
        Blue = GammaCorrect(((CInt(C2.B) - C1.B) * C1Distance) \ TotalDistance + C1.B)
        Return RGB565(Color.FromArgb(Red, Green, Blue))
    End Function

    ''' <summary>
    ''' Gives the same result GradientColor would give for two equal colours, without interpolating
    ''' row by row.
    ''' </summary>
    Private Function GammaCorrect(Color As Color) As Color
        Dim Red, Green, Blue As Byte
        Red = GammaCorrect(Color.R)
        Green = GammaCorrect(Color.G)
        Blue = GammaCorrect(Color.B)
        Return RGB565(Color.FromArgb(Red, Green, Blue))
    End Function

    ''' <summary>
    ''' Walks the anchors from bottom to top, pairing each coloured anchor with the next coloured
    ''' one and filling every row between them, both ends included. Uncoloured anchors in between
    ''' are skipped, so a gradient spans across them.
    ''' </summary>
    Private Sub RethinkBarColors()
        Dim RangeStart As AnchorPoint
        Dim RangeEnd As AnchorPoint
        Dim Range As Integer = 0
        Dim RangeStartIndex, RangeEndIndex As Integer
        Dim RangeColor As Color

        ' Cleared first so that the early exits leave no bar drawn and no export.
        Colors = Nothing
        btnExport.Enabled = False
        RangeStartIndex = 0
        Do While RangeStartIndex < Anchors.Count AndAlso Not Anchors(RangeStartIndex).ColorSet
            RangeStartIndex += 1
        Loop

        ' No coloured anchor at all, or only the topmost one is coloured: nothing to interpolate.
        If RangeStartIndex >= Anchors.Count - 1 Then
            Exit Sub
        End If

        RangeStart = Anchors(RangeStartIndex)

        RangeEndIndex = RangeStartIndex + 1
        Do While RangeEndIndex < Anchors.Count AndAlso Not Anchors(RangeEndIndex).ColorSet
            RangeEndIndex += 1
        Loop
        ' Only one coloured anchor exists, so there is no range.
        If RangeEndIndex = Anchors.Count Then
            Exit Sub
        End If
        RangeEnd = Anchors(RangeEndIndex)
        Range = RangeEnd.Position - RangeStart.Position
        ' Rows below the first coloured anchor or above the last keep the default Color value.
        ReDim Colors(BarHeight - 1)

        Do
            If RangeStart.Color.Equals(RangeEnd.Color) Then
                RangeColor = GammaCorrect(RangeStart.Color)
                For y = RangeStart.Position To RangeEnd.Position
                    Colors(y) = RangeColor
                Next
            Else
                ' The end row of one range is also the start row of the next; both writes give the
                ' same anchor colour, so the overwrite is harmless.
                For y = RangeStart.Position To RangeEnd.Position
                    Colors(y) = GradientColor(RangeStart.Color, RangeEnd.Color, y - RangeStart.Position, Range)
                Next
            End If

            RangeStartIndex = RangeEndIndex
            RangeStart = RangeEnd
            RangeEndIndex += 1
            Do While RangeEndIndex < Anchors.Count AndAlso Not Anchors(RangeEndIndex).ColorSet
                RangeEndIndex += 1
            Loop
            ' When no further coloured anchor exists, RangeEndIndex equals Anchors.Count and the
            ' loop ends; RangeEnd keeps the old pair, but it is not used again.
            If RangeEndIndex < Anchors.Count Then
                RangeEnd = Anchors(RangeEndIndex)
                Range = RangeEnd.Position - RangeStart.Position
            End If
        Loop Until RangeEndIndex = Anchors.Count

        ' Export needs both ends of the bar coloured, because only then did the loop above write
        ' every row of Colors.
        If Anchors.Count >= 2 AndAlso Anchors(0).Position = 0 AndAlso Anchors(0).ColorSet AndAlso Anchors(Anchors.Count - 1).Position = BarHeight - 1 AndAlso Anchors(Anchors.Count - 1).ColorSet Then
            btnExport.Enabled = True
        Else
            btnExport.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' True when an integer multiple of Grid lies in [P1, P2), where P1 is the previous row's dB
    ''' and P2 is the current row's dB. A Grid of 0 finds none.
    ''' </summary>
    Private Function GridPos(Grid As Integer, P1 As Double, P2 As Double, ByRef Pos As Integer) As Boolean
        Dim VPos As Integer
        ' The smallest integer not below P1. The test below accepts it only if it lies below P2.
        VPos = Math.Ceiling(P1)
        ' Only VPos is tested, so if one row step spans several multiples of Grid, only the lowest
        ' of them can be found.
        If Grid <> 0 AndAlso P2 > VPos Then
            ' Integer division equals true division only when Grid divides VPos exactly; -54 \ 6 =
            ' -9 = -54 / 6, while -55 gives -9 and about -9.17.
            If VPos \ Grid = VPos / Grid Then
                ' A mark nearer the previous row is moved onto that row; on a tie it stays on the
                ' current row.
                If Math.Abs(P1 - VPos) < Math.Abs(P2 - VPos) Then
                    Pos -= 1
                End If
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Rebuilds the anchor list from the dB grid and carries colours over from the old anchors by
    ''' their order, not by their dB value. Old anchors are used up from the front, and the last old
    ''' one is kept back for the top end.
    ''' </summary>
    Private Sub RethinkBarLayout()
        Dim RowDb As Double
        Dim NewAnchor As AnchorPoint
        Dim PreviousRowDb As Double
        Dim DbPerRow As Double
        Dim NewAnchors As New List(Of AnchorPoint)
        Dim MarkRow As Integer

        ' Example: BottomDb -60, TopDb 0 and BarHeight 31 give 2 dB per row; with AnchorGridDb 6,
        ' the loop at y = 4 sees -54 between -56 and -52 (VPos -54, which is 0 away from P1 =
        ' -54), so the mark moves to row 3.
        DbPerRow = (TopDb - BottomDb) / (BarHeight - 1)
        ' The bottom colour is kept only when at least one other old anchor remains to supply the
        ' top.
        If Anchors.Count >= 2 AndAlso Anchors(0).ColorSet Then
            NewAnchors.Add(Anchors(0))
            Anchors.RemoveAt(0)
        Else
            If Anchors.Count > 0 Then Anchors.RemoveAt(0)
            NewAnchor = Nothing
            NewAnchor.dBV = TopDb.ToString()
            NewAnchors.Add(Nothing)
        End If
        PreviousRowDb = BottomDb
        For y As Integer = 1 To BarHeight - 2
            RowDb = y * DbPerRow + BottomDb
            MarkRow = y
            ' Row 0 is excluded because the bottom anchor already occupies it.
            If GridPos(AnchorGridDb, PreviousRowDb, RowDb, MarkRow) AndAlso MarkRow > 0 Then
                NewAnchor = Nothing
                NewAnchor.Position = MarkRow
                NewAnchor.dBV = CInt(RowDb).ToString()
                ' Keeps the last old anchor for the top. Example: old anchors red, green, blue;
                ' red stays at the bottom, the first grid mark takes green, later marks get no
                ' colour, and the top takes blue.
                If Anchors.Count > 1 Then
                    If Anchors(0).ColorSet Then
                        NewAnchor.Color = Anchors(0).Color
                        NewAnchor.ColorSet = True
                    End If
                    Anchors.RemoveAt(0)
                End If
                NewAnchors.Add(NewAnchor)
            End If
            PreviousRowDb = RowDb
        Next
        ' The loop creates marks only up to row BarHeight - 2, so the top anchor is added here.
        If NewAnchors(NewAnchors.Count - 1).Position <> BarHeight - 1 Then
            NewAnchor = Nothing
            If Anchors.Count >= 1 Then
                If Anchors(Anchors.Count - 1).ColorSet Then
                    NewAnchor.Color = Anchors(Anchors.Count - 1).Color
                    NewAnchor.ColorSet = True
                End If
            End If
            NewAnchor.Position = BarHeight - 1
            NewAnchor.dBV = BottomDb.ToString()
            NewAnchors.Add(NewAnchor)
        End If
        Anchors = NewAnchors
        ' The scale rows are recomputed before the colours, and the colours last, because they
        ' depend on the new anchor list.
        If cbShowScale.Checked Then RethinkScaleLayout()
        RethinkBarColors()
    End Sub

    Private Function IntFromTb(TB As TextBox, ByRef Value As Integer) As Boolean
        ' TryParse writes 0 when it fails, so Value is changed only when the text is a number.
        Dim Parsed As Integer
        If Not Integer.TryParse(TB.Text, Parsed) Then Return False
        Value = Parsed
        Return True
    End Function

    ''' <summary>
    ''' Like IntFromTb; Double.TryParse reads the text with the current culture's decimal separator.
    ''' </summary>
    Private Function DblFromTb(TB As TextBox, ByRef Value As Double) As Boolean
        Dim Parsed As Double
        If Not Double.TryParse(TB.Text, Parsed) Then Return False
        Value = Parsed
        Return True
    End Function

    ''' <summary>
    ''' A red background marks unparsable text; Value is left as it was.
    ''' </summary>
    Private Function IntFromTbFeedback(TB As TextBox, ByRef Value As Integer) As Boolean
        If IntFromTb(TB, Value) Then
            TB.BackColor = SystemColors.Window
            Return True
        Else
            TB.BackColor = Color.Red
            Return False
        End If
    End Function

    Private Function DblFromTbFeedback(TB As TextBox, ByRef Value As Double) As Boolean
        If DblFromTb(TB, Value) Then
            TB.BackColor = SystemColors.Window
            Return True
        Else
            TB.BackColor = Color.Red
            Return False
        End If
    End Function

    ''' <summary>
    ''' AndAlso short-circuits, so keys other than Enter neither parse the text nor recolour the
    ''' box.
    ''' </summary>
    Private Function IntResultOnEnterKey(TB As TextBox, Key As Char, ByRef Value As Integer) As Boolean
        Return Key = ControlChars.Cr AndAlso IntFromTbFeedback(TB, Value)
    End Function

    Private Function DblResultOnEnterKey(TB As TextBox, Key As Char, ByRef Value As Double) As Boolean
        Return Key = ControlChars.Cr AndAlso DblFromTbFeedback(TB, Value)
    End Function

    Private Sub ChangeColor(AnchorIndex As Integer, Optional Clear As Boolean = False)
        Dim Anchor As AnchorPoint
        ' AnchorPoint is a Structure, so the list returns a copy; the edited copy has to be
        ' written back to the list, or the change is lost.
        Anchor = Anchors(AnchorIndex)
        If Clear Then
            Anchor.ColorSet = False
        Else
            If dlgColor.ShowDialog(Me) = DialogResult.OK Then
                ' Stored already reduced, so the marker in the preview shows the colour the export
                ' will produce.
                Anchor.Color = RGB565(dlgColor.Color)
                Anchor.ColorSet = True
            End If
        End If
        Anchors(AnchorIndex) = Anchor
        RethinkBarColors()
        pnlPreview.Refresh()
    End Sub

    ''' <summary>
    ''' Blends Shade over Base using Shade's alpha; the result is opaque. Example: base red 200
    ''' under a black shade with alpha 96 gives 200 * 159 / 255 = 124.7, floored to 124.
    ''' </summary>
    Private Function ShadedColor(Base As Color, Shade As Color) As Color
        Dim FaktorBase, FaktorShade As Double
        Dim R, G, B As Integer
        FaktorBase = (255 - Shade.A) / 255
        FaktorShade = Shade.A / 255
        R = Math.Floor(Base.R * FaktorBase + Shade.R * FaktorShade)
        G = Math.Floor(Base.G * FaktorBase + Shade.G * FaktorShade)
        B = Math.Floor(Base.B * FaktorBase + Shade.B * FaktorShade)
        Return Color.FromArgb(R, G, B)
    End Function


    ''' <summary>
    ''' Returns the word for the cell at X, Y, counted from the top-left, and then moves X, Y one
    ''' cell on in row-major order, so successive calls walk the whole bar.
    ''' </summary>
    Private Function ColorWord(ByRef X As Integer, ByRef Y As Integer) As String
        Dim Index, R, G, B As Integer
        Dim RGB565 As Integer
        Dim ColorHex As String
        Dim ColorCode As Color
        Index = BarHeight - Y - 1
        ColorCode = Colors(Index)
        If Scales.Contains(Index) Then
            ColorCode = ShadedColor(ColorCode, ScaleColor)
        End If
        ' Packs 5-6-5 bits into 16. Example: (200, 100, 50) gives 0xC800 | 0x0320 | 0x0006 =
        ' 0xCB26.
        R = (ColorCode.R And &B11111000) << 8
        G = (ColorCode.G And &B11111100) << 3
        B = (ColorCode.B And &B11111000) >> 3
        RGB565 = R Or G Or B
        ColorHex = "0x" & RGB565.ToString("X4")
        X += 1
        If X = BarWidth Then
            X = 0
            Y += 1
        End If
        Return ColorHex
    End Function

    ''' <summary>
    ''' The same row walk as in RethinkBarLayout, but with ScaleGrid; row 0 may be marked here,
    ''' since no anchor reserves it.
    ''' </summary>
    Private Sub RethinkScaleLayout()
        Dim RowDb As Double
        Dim DbPerRow As Double
        Dim PreviousRowDb As Double
        Dim MarkRow As Integer

        Scales.Clear()
        DbPerRow = (TopDb - BottomDb) / (BarHeight - 1)
        PreviousRowDb = BottomDb
        For y As Integer = 1 To BarHeight - 2
            RowDb = y * DbPerRow + BottomDb
            MarkRow = y
            If GridPos(ScaleGrid, PreviousRowDb, RowDb, MarkRow) Then
                Scales.Add(MarkRow)
            End If
            PreviousRowDb = RowDb
        Next
    End Sub

    Private Sub RethinkScaleColor()
        ' Color.FromArgb accepts an alpha only from 0 to 255, which tbScaleAlpha_KeyPress ensures
        ' by clamping.
        ScaleColor = Color.FromArgb(ScaleAlpha, ScaleBaseColor)
    End Sub

#End Region

#Region "Eingabefelder"
    Private Sub tb_Enter(sender As Object, e As EventArgs) Handles tbHeight.Enter, tbWidth.Enter, tbDbTop.Enter, tbDbBottom.Enter, tbAnchorGrid.Enter, tbGradientGamma.Enter, tbScaleGrid.Enter, tbScaleAlpha.Enter
        ' Clears the red error background as soon as the box gets focus.
        CType(sender, TextBox).BackColor = SystemColors.Window
    End Sub
    Private Sub tbHeight_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tbHeight.KeyPress
        If IntResultOnEnterKey(sender, e.KeyChar, BarHeight) Then
            ' Stops the text box from processing the Enter character itself.
            e.Handled = True
            RethinkBarLayout()
            AdjustFormLayout()
        End If
    End Sub
    ''' <summary>
    ''' Leaving the box discards any unconfirmed or invalid text and shows the value in use.
    ''' </summary>
    Private Sub tbHeight_Leave(sender As Object, e As EventArgs) Handles tbHeight.Leave
        With CType(sender, TextBox)
            .Text = BarHeight.ToString()
            .BackColor = SystemColors.Window
        End With
    End Sub
    Private Sub tbWidth_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tbWidth.KeyPress
        ' Width affects only drawing and export, since every row has a single colour, so the
        ' anchors are not rebuilt.
        If IntResultOnEnterKey(sender, e.KeyChar, BarWidth) Then
            e.Handled = True
            AdjustFormLayout()
        End If
    End Sub

    Private Sub tbWidth_Leave(sender As Object, e As EventArgs) Handles tbWidth.Leave
        With CType(sender, TextBox)
            .Text = BarWidth.ToString()
            .BackColor = SystemColors.Window
        End With
    End Sub
    Private Sub nudZoom_ValueChanged(sender As Object, e As EventArgs) Handles nudZoom.ValueChanged
        Zoom = nudZoom.Value
        RethinkBarLayout()
        AdjustFormLayout()
    End Sub
    Private Sub tbDbTop_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tbDbTop.KeyPress
        If IntResultOnEnterKey(sender, e.KeyChar, TopDb) Then
            e.Handled = True
            RethinkBarLayout()
            pnlPreview.Refresh()
        End If
    End Sub

    Private Sub tbDbTop_Leave(sender As Object, e As EventArgs) Handles tbDbTop.Leave
        With CType(sender, TextBox)
            .Text = TopDb.ToString()
            .BackColor = SystemColors.Window
        End With
    End Sub
    Private Sub tbDbBottom_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tbDbBottom.KeyPress
        If IntResultOnEnterKey(sender, e.KeyChar, BottomDb) Then
            e.Handled = True
            RethinkBarLayout()
            pnlPreview.Refresh()
        End If
    End Sub

    Private Sub tbDbBottom_Leave(sender As Object, e As EventArgs) Handles tbDbBottom.Leave
        With CType(sender, TextBox)
            .Text = BottomDb.ToString()
            .BackColor = SystemColors.Window
        End With
    End Sub
    Private Sub tbAnchorGrid_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tbAnchorGrid.KeyPress
        If IntResultOnEnterKey(sender, e.KeyChar, AnchorGridDb) Then
            e.Handled = True
            RethinkBarLayout()
            pnlPreview.Refresh()
        End If
    End Sub
    Private Sub tbAnchorGrid_Leave(sender As Object, e As EventArgs) Handles tbAnchorGrid.Leave
        With CType(sender, TextBox)
            .Text = AnchorGridDb.ToString()
            .BackColor = SystemColors.Window
        End With
    End Sub
    Private Sub tbGradientGamma_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tbGradientGamma.KeyPress
        ' Gamma changes only the row colours, not where the anchors sit.
        If DblResultOnEnterKey(sender, e.KeyChar, GradientGamma) Then
            e.Handled = True
            RethinkBarColors()
            pnlPreview.Refresh()
        End If
    End Sub

    Private Sub tbGradientGamma_Leave(sender As Object, e As EventArgs) Handles tbGradientGamma.Leave
        With CType(sender, TextBox)
            .Text = GradientGamma.ToString("0.0")
            .BackColor = SystemColors.Window
        End With
    End Sub

#End Region

#Region "Preview"
    ''' <summary>
    ''' Draws the anchor markers to the right of the bar (a square below the top anchor, a square
    ''' above the bottom one, and a labelled circle for each inner anchor), then the bar rows, then
    ''' the scale rows. Markers are drawn even when Colors is Nothing.
    ''' </summary>
    Private Sub pnlPreview_Paint(sender As Object, e As PaintEventArgs) Handles pnlPreview.Paint
        If Anchors.Count > 0 Then
            Dim BaseLineX, BaseLineY, Index As Integer
            Dim Pen As Pen
            Dim TextBrush, AnchorBrush As Brush
            BaseLineX = Zoom * BarWidth

            Pen = New Pen(pnlPreview.ForeColor)
            TextBrush = New SolidBrush(pnlPreview.ForeColor)

            ' With pixel rows counted down from the top, this is the lowest pixel of the bar row
            ' at Position.
            BaseLineY = Zoom * BarHeight - 1 - Zoom * Anchors(0).Position
            e.Graphics.DrawLine(Pen, BaseLineX, BaseLineY, BaseLineX + 48, BaseLineY)
            If Anchors(0).ColorSet Then
                AnchorBrush = New SolidBrush(Anchors(0).Color)
                e.Graphics.FillRectangle(AnchorBrush, BaseLineX + 49, BaseLineY - 10, 10, 10)
                AnchorBrush.Dispose()
            End If
            e.Graphics.DrawRectangle(Pen, BaseLineX + 49, BaseLineY - 10, 10, 10)

            For Index = 1 To Anchors.Count - 2
                BaseLineY = Zoom * BarHeight - 1 - Zoom * Anchors(Index).Position
                e.Graphics.DrawLine(Pen, BaseLineX, BaseLineY, BaseLineX + 35, BaseLineY)
                Dim Str As String = Anchors(Index).dBV
                Dim SZ As SizeF
                SZ = e.Graphics.MeasureString(Str, Font)
                ' The label is right-aligned to end near BaseLineX + 30, just under the marker
                ' line.
                e.Graphics.DrawString(Str, Font, TextBrush, BaseLineX + 30 - CInt(SZ.Width), BaseLineY + 3)
                If Anchors(Index).ColorSet Then
                    AnchorBrush = New SolidBrush(Anchors(Index).Color)
                    e.Graphics.FillEllipse(AnchorBrush, BaseLineX + 36, BaseLineY - 5, 10, 10)
                    AnchorBrush.Dispose()
                End If
                e.Graphics.DrawEllipse(Pen, BaseLineX + 36, BaseLineY - 5, 10, 10)
            Next

            BaseLineY = Zoom * BarHeight - 1 - Zoom * Anchors(Anchors.Count - 1).Position
            e.Graphics.DrawLine(Pen, BaseLineX, BaseLineY, BaseLineX + 48, BaseLineY)
            If Anchors(Anchors.Count - 1).ColorSet Then
                AnchorBrush = New SolidBrush(Anchors(Anchors.Count - 1).Color)
                e.Graphics.FillRectangle(AnchorBrush, BaseLineX + 49, BaseLineY, 10, 10)
                AnchorBrush.Dispose()
            End If
            e.Graphics.DrawRectangle(Pen, BaseLineX + 49, BaseLineY, 10, 10)

            Pen.Dispose()
            TextBrush.Dispose()

            If Not Colors Is Nothing Then
                Dim ColorIndex, Y As Integer
                BaseLineX = Zoom * BarWidth
                If Zoom = 1 Then
                    ' Screen row Y shows Colors(BarHeight - 1 - Y), so row 0 of the data lands at
                    ' the bottom.
                    For Y = 0 To BarHeight - 1
                        ColorIndex = BarHeight - Y - 1
                        Pen = New Pen(Colors(ColorIndex))
                        e.Graphics.DrawLine(Pen, 0, Y, BaseLineX, Y)
                        Pen.Dispose()
                    Next
                Else
                    For Y = 0 To BarHeight - 1
                        ColorIndex = BarHeight - Y - 1
                        ' At higher zoom each data row becomes a Zoom-pixel-tall band.
                        BaseLineY = Zoom * Y
                        TextBrush = New SolidBrush(Colors(ColorIndex))
                        e.Graphics.FillRectangle(TextBrush, 0, BaseLineY, BaseLineX, Zoom)
                        TextBrush.Dispose()
                    Next
                End If
            End If
            If Scales.Count > 0 AndAlso Not Colors Is Nothing Then
                Dim ScaleIndex As Integer
                BaseLineX = Zoom * BarWidth
                If Zoom = 1 Then
                    For ScaleIndex = 0 To Scales.Count - 1
                        Pen = New Pen(ShadedColor(Colors(Scales(ScaleIndex)), ScaleColor))
                        BaseLineY = Zoom * BarHeight - 1 - Zoom * Scales(ScaleIndex)
                        e.Graphics.DrawLine(Pen, 0, BaseLineY, BaseLineX, BaseLineY)
                        Pen.Dispose()
                    Next
                Else
                    For ScaleIndex = 0 To Scales.Count - 1
                        TextBrush = New SolidBrush(ShadedColor(Colors(Scales(ScaleIndex)), ScaleColor))
                        ' The band starts half a zoom step above the row's lowest pixel; at Zoom 4
                        ' it covers the lower three pixels of the row and the top pixel of the row
                        ' below.
                        BaseLineY = Zoom * BarHeight - 1 - Zoom * Scales(ScaleIndex) - Zoom \ 2
                        e.Graphics.FillRectangle(TextBrush, 0, BaseLineY, BaseLineX, Zoom)
                        TextBrush.Dispose()
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hit tests mirror the drawing geometry in pnlPreview_Paint. A left click opens the colour
    ''' dialog for an anchor, and a right click clears its colour.
    ''' </summary>
    Private Sub pnlPreview_MouseClick(sender As Object, e As MouseEventArgs) Handles pnlPreview.MouseClick
        If Anchors.Count > 0 Then
            Dim BaseLineX As Integer = Zoom * BarWidth
            If e.X >= BaseLineX + 49 AndAlso e.X <= BaseLineX + 49 + 10 Then
                ' Near the top edge lies the square of the last anchor (Position BarHeight - 1);
                ' near the bottom edge lies the square of the first.
                If e.Y <= 10 Then
                    If e.Button = MouseButtons.Left Then
                        ChangeColor(Anchors.Count - 1)
                    ElseIf e.Button = MouseButtons.Right Then
                        ChangeColor(Anchors.Count - 1, True)
                    End If
                ElseIf e.Y >= Zoom * BarHeight - 10 Then
                    If e.Button = MouseButtons.Left Then
                        ChangeColor(0)
                    ElseIf e.Button = MouseButtons.Right Then
                        ChangeColor(0, True)
                    End If
                End If
            End If

            If e.X >= BaseLineX + 36 AndAlso e.X <= BaseLineX + 36 + 10 Then
                ' Inner anchors rise on screen as the index grows, so once an anchor's line lies
                ' above the click point, no later anchor can match and the search stops.
                For KlickIndex As Integer = 1 To Anchors.Count - 2
                    Dim BaseLineY As Integer
                    BaseLineY = Zoom * BarHeight - 1 - Zoom * Anchors(KlickIndex).Position
                    If e.Y >= BaseLineY - 5 AndAlso e.Y <= BaseLineY + 5 Then
                        If e.Button = MouseButtons.Left Then
                            ChangeColor(KlickIndex)
                            Exit For
                        ElseIf e.Button = MouseButtons.Right Then
                            ChangeColor(KlickIndex, True)
                            Exit For
                        End If
                    ElseIf BaseLineY < e.Y Then
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Writes the bar as a C initialiser, 16 words to a line, top row first; the text refers to
    ''' ITEM_WIDTH and BAR_HEIGHT, which it does not define.
    ''' </summary>
    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        Dim LineCount, Rest As Integer
        Dim ResultSB As System.Text.StringBuilder
        LineCount = BarWidth * BarHeight \ 16
        ' Each word takes 8 characters ("0x" plus four hex digits and ", "); the extra 200 leave
        ' room for the header and the line breaks.
        ResultSB = New System.Text.StringBuilder(BarWidth * BarHeight * 8 + 200)
        ' Keeps 1 to 16 words for the last line, which has no trailing comma. Example: 80 cells
        ' give 80 \ 16 = 5, which divides evenly, so 4 full lines plus a last line of 16; 50 cells
        ' give 3 full lines plus 2.
        If LineCount * 16 = BarWidth * BarHeight Then
            LineCount -= 1
        End If
        ResultSB.Append("static const uint16_t barcolors[ITEM_WIDTH * BAR_HEIGHT] = {" & vbCrLf)
        Dim ColorPos As Integer = 0
        Dim X, Y As Integer
        For LineIndex As Integer = 0 To LineCount - 1
            ResultSB.Append(vbTab)
            For i As Integer = 0 To 14
                ResultSB.Append(ColorWord(X, Y))
                ResultSB.Append(", ")
            Next
            ResultSB.Append(ColorWord(X, Y))
            ResultSB.Append(",")
            ResultSB.Append(vbCrLf)
            ColorPos += 16
        Next
        Rest = BarWidth * BarHeight - ColorPos
        ResultSB.Append(vbTab)
        ' Rest - 1 words with separators, then the final word on its own.
        For i As Integer = 0 To Rest - 2
            ResultSB.Append(ColorWord(X, Y))
            ResultSB.Append(", ")
        Next
        ResultSB.Append(ColorWord(X, Y))
        ResultSB.Append(vbCrLf)
        ResultSB.Append("};" & vbCrLf)
        Clipboard.SetText(ResultSB.ToString())
    End Sub

    Private Sub cbShowScale_Click(sender As Object, e As EventArgs) Handles cbShowScale.Click
        ' For a CheckBox, Click is raised after Checked has toggled, so Checked already holds the
        ' new state here.
        If cbShowScale.Checked Then
            tbScaleGrid.ReadOnly = False
            tbScaleGrid.Text = ScaleGrid.ToString()
            tbScaleAlpha.ReadOnly = False
            tbScaleAlpha.Text = ScaleAlpha.ToString()
            pbScaleColor.BackColor = ScaleBaseColor
            pbScaleColor.Enabled = True
            RethinkScaleColor()
            RethinkScaleLayout()
        Else
            ' An empty Scales list makes both the preview and ColorWord skip the shading.
            Scales.Clear()
            tbScaleGrid.ReadOnly = True
            tbScaleGrid.Text = Nothing
            tbScaleAlpha.ReadOnly = True
            tbScaleAlpha.Text = Nothing
            pbScaleColor.BackColor = SystemColors.Control
            pbScaleColor.Enabled = False
        End If
        pnlPreview.Refresh()
    End Sub

    Private Sub pbScaleColor_Click(sender As Object, e As EventArgs) Handles pbScaleColor.Click
        If dlgColor.ShowDialog(Me) = DialogResult.OK Then
            ' Kept at full precision; the shaded colour is reduced to 16 bits only when ColorWord
            ' packs it.
            ScaleBaseColor = dlgColor.Color
            pbScaleColor.BackColor = ScaleBaseColor
            RethinkScaleColor()
            pnlPreview.Refresh()
        End If
    End Sub

    Private Sub tbScaleGrid_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tbScaleGrid.KeyPress
        If IntResultOnEnterKey(sender, e.KeyChar, ScaleGrid) Then
            e.Handled = True
            RethinkScaleLayout()
            pnlPreview.Refresh()
        End If
    End Sub
    Private Sub tbScaleGrid_Leave(sender As Object, e As EventArgs) Handles tbScaleGrid.Leave
        With CType(sender, TextBox)
            .Text = ScaleGrid.ToString()
            .BackColor = SystemColors.Window
        End With
    End Sub
    Private Sub tbScaleAlpha_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tbScaleAlpha.KeyPress
        If IntResultOnEnterKey(sender, e.KeyChar, ScaleAlpha) Then
            e.Handled = True
            ' Example: 300 becomes 255 and -5 becomes 0; the Leave handler then shows the clamped
            ' value.
            ScaleAlpha = Math.Max(0, Math.Min(255, ScaleAlpha))
            RethinkScaleColor()
            pnlPreview.Refresh()
        End If
    End Sub

    Private Sub tbScaleAlpha_Leave(sender As Object, e As EventArgs) Handles tbScaleAlpha.Leave
        With CType(sender, TextBox)
            .Text = ScaleAlpha.ToString()
            .BackColor = SystemColors.Window
        End With
    End Sub

    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        ' Height is never 0 after the first run, so this setup happens only on the first Shown
        ' event.
        If DesignedWindowHeight = 0 Then
            DesignedWindowHeight = Height
            DesignedWindowWidth = Width
            IntFromTb(tbHeight, DesignedBarHeight)
            IntFromTb(tbWidth, DesignedBarWidth)
            DesignedZoom = nudZoom.Value
            WindowHeight = DesignedWindowHeight
            WindowWidth = DesignedWindowWidth
            BarHeight = DesignedBarHeight
            BarWidth = DesignedBarWidth
            Zoom = DesignedZoom
            ' The dB and gamma fields are read before RethinkBarLayout, which uses them; a box
            ' that fails to parse leaves its field at 0.
            IntFromTb(tbDbTop, TopDb)
            IntFromTb(tbDbBottom, BottomDb)
            IntFromTb(tbAnchorGrid, AnchorGridDb)
            DblFromTb(tbGradientGamma, GradientGamma)
            RethinkBarLayout()

            ShowScale = cbShowScale.Checked
            If ShowScale Then
                IntFromTb(tbScaleGrid, ScaleGrid)
                ScaleBaseColor = pbScaleColor.BackColor
                IntFromTb(tbScaleAlpha, ScaleAlpha)
                RethinkScaleColor()
                RethinkScaleLayout()
            Else
                ' Defaults that cbShowScale_Click copies into the boxes when the scale is first
                ' switched on.
                ScaleGrid = 6
                ScaleBaseColor = Color.Black
                ScaleAlpha = 96
                ScaleColor = ScaleBaseColor
            End If
            pnlPreview.Refresh()
        End If
    End Sub

End Class
