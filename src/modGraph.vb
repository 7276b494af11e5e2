' Measures the width or height a string takes when drawn with a given font and StringFormat. It
' asks GDI+ for the region of one character range spanning the whole string and takes that
' region's bounding box.
Option Strict On
Option Explicit On 

Module modGraph
    ' Drawing.Graphics.MeasureString の代わり
    'Charcterrangeも使うため 2005/09/25
    Public Function gfGetRectTextX(ByVal pGraphics As Graphics _
                                , ByVal pstrString As String _
                                , ByVal pfnt As Font _
                                , ByVal pfmt As StringFormat) As Single

        Dim rect As New RectangleF
        ' The 1000 by 1000 box is the layout area the string is measured in.
        rect.Width = 1000
        rect.Height = 1000

        ' StringFormat に測定文字範囲をセット
        Dim range(0) As CharacterRange
        range(0) = New CharacterRange(0, pstrString.Length)
        ' Replaces any ranges already set on the caller's StringFormat, which keeps this single
        ' range after the call.
        pfmt.SetMeasurableCharacterRanges(range)   ' この行がキモ

        ' MeasureCharacterRanges で領域を取得し GetBounds で文字列が占める矩形を知る
        Dim Regions() As Region
        Regions = pGraphics.MeasureCharacterRanges(pstrString, pfnt, rect, pfmt)


        ' One range was set, so the array holds one region, and only that region needs disposing.
        Dim rect2 As RectangleF = Regions(0).GetBounds(pGraphics)
        Regions(0).Dispose()

        gfGetRectTextX = rect2.Width   ' 結果の出力

    End Function
    Public Function gfGetRectTextY(ByVal pGraphics As Graphics _
                , ByVal pstrString As String _
                , ByVal pfnt As Font _
                , ByVal pfmt As StringFormat) As Single

        Dim rect As New RectangleF
        rect.Width = 1000
        rect.Height = 1000

        ' StringFormat に測定文字範囲をセット
        Dim range(0) As CharacterRange
        range(0) = New CharacterRange(0, pstrString.Length)
        pfmt.SetMeasurableCharacterRanges(range)   ' この行がキモ

        ' MeasureCharacterRanges で領域を取得し GetBounds で文字列が占める矩形を知る
        Dim Regions() As Region
        Regions = pGraphics.MeasureCharacterRanges(pstrString, pfnt, rect, pfmt)

        Dim rect2 As RectangleF = Regions(0).GetBounds(pGraphics)
        Regions(0).Dispose()

        gfGetRectTextY = rect2.Height   ' 結果の出力

    End Function
End Module
