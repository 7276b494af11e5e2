#Region " 機能説明 "

'----------------------------------------------------------------------------------------------------
' 機能
'   「部門別収益性分析」グラフ表示フォームであり、指定年月度の部別収益性分析をグラフ表示する
'
' 備考
'   MDIフォームから呼び出し可能なフォーム
'----------------------------------------------------------------------------------------------------

#End Region

#Region " Imports statements "
Imports System.Math
#End Region

''' <summary>
''' Draws a monthly profitability chart for the year and month picked in two combo boxes, both on
''' screen and on a landscape printed page. Each department with positive sales becomes a column
''' whose width is its share of the month's total sales, and each column stacks coloured cost items
''' as percentages of that department's own sales; a title block and a colour legend sit to the
''' right. msubMakeGraph computes the tick scale and the plot rectangle into fields that mfintGetX
''' and mfintGetY read, then calls the title, bar, axis and legend routines. Picking a month renders
''' into a bitmap whose BMP bytes Paint replays, while printing renders afresh into the page
''' margins, or previews when Shift is held.
''' </summary>
Public Class frmGraphTsukibetsu

#Region " クラス変数 "
    ''' <summary>
    ''' Passed nothing but the year and month strings from the combos; supplies the year list and,
    ''' for a chosen year, the month list.
    ''' </summary>
    Private mobj実績データ As New cls実績データ
    ''' <summary>
    ''' Read from XML on load; each row gives a department code and name, and the row order sets the
    ''' left-to-right order of the columns.
    ''' </summary>
    Private mobj部門マスタ As New cls部門マスタ
    ''' <summary>
    ''' Read from XML on load; row 0 is skipped by both the legend and its width estimate, and the
    ''' rows after it give the legend names and the ARGB fill colours.
    ''' </summary>
    Private mobj科目マスタ As New cls科目マスタ
    ''' <summary>
    ''' True only between a Shift key-down and the next key event; btnPrint_Click reads it to choose
    ''' preview over printing and resets it after previewing.
    ''' </summary>
    Private mblnShift As Boolean = False
    ''' <summary>
    ''' Plot area in pixels, rebuilt by every msubMakeGraph call; mfintGetX, mfintGetY, the axis
    ''' routine and the legend all read it, so it must be set before any of them draw.
    ''' </summary>
    Private mrect As Rectangle
    ''' <summary>
    ''' Top and bottom of the vertical scale in percent, both rounded up to whole tick steps by
    ''' msubMakeGraph; together they form the span mfintGetY divides by.
    ''' </summary>
    Private mdblMaxYP As Double = 0
    Private mdblMaxYM As Double = 0
    ''' <summary>
    ''' Holds the last graph as a BMP so picArea_Paint can redraw it.
    ''' </summary>
    Private mbytBuffer() As Byte
    ''' <summary>
    ''' Kept across clicks so each print or preview reuses the same page settings, which are always
    ''' forced to landscape before use.
    ''' </summary>
    Private storedPageSettings As New System.Drawing.Printing.PageSettings
    Private storedPrinterSettings As New System.Drawing.Printing.PrinterSettings
#End Region

#Region " フォームイベント "
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' メソッド  : frmGraphTsukibetsu_KeyDown ,  frmGraphTsukibetsu_KeyUp
    ' 機能      : キー押下を検知
    ' 返り値    : 無し
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub frmGraphTsukibetsu_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Any other key pressed while Shift is held sets the flag back to False, so only a bare
        ' Shift press arms the preview.
        mblnShift = (e.KeyCode = Keys.ShiftKey)
    End Sub
    Private Sub frmGraphTsukibetsu_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Releasing any key clears the flag, including releasing a key other than Shift.
        mblnShift = False
    End Sub

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' メソッド  : frmGraphTsukibetsu_Load
    ' 機能      : フォームロード処理
    ' 返り値    : 無し
    ' 機能説明  :  プログラム起動時処理（計算結果ファイルの読込、画面項目内容初期化）
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub frmGraphTsukibetsu_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Starts at the 700-pixel floor; it is raised to the parent's client height when that is
        ' taller.
        Dim intMinHeight As Integer = 700
        Dim intFormHeader As Integer


        'フォーム高さが 700 より大きい場合は、700を最低限の高さとする
        If Me.Parent.ClientSize.Height > intMinHeight Then
            intMinHeight = Me.Parent.ClientSize.Height
        End If
        ' Only grows the form and never shrinks it; the picture box gains exactly as much height
        ' as the form, because intFormHeader keeps the fixed space around it.
        If intMinHeight > Me.Height Then
            intFormHeader = Me.Height - picArea.Height
            Me.Height = intMinHeight - 16
            picArea.Height = Me.Height - intFormHeader

            '297 : 210 = x : picArea.Height  { 297 * picArea.Height / 210 = x }
            picArea.Width = picArea.Height * 297 / 210
            ' Adds 16 pixels of border to the right of the widened picture box.
            Me.Width = picArea.Left + picArea.Width + 16
        End If

        Me.Top = (Me.Parent.ClientSize.Height / 2 - Me.Height / 2) * 0.8  '丁度の高さだと下の方が見にくいので、0.8倍の高さとする。
        Me.Left = Me.Parent.ClientSize.Width / 2 - Me.Width / 2
        ' Clamping stops a form larger than the parent's client area from opening above or left of
        ' it.
        If Me.Top < 0 Then
            Me.Top = 0
        End If
        If Me.Left < 0 Then
            Me.Left = 0
        End If

        '対象年月コンボの設定
        cboYY.DataSource = mobj実績データ.NenList("")

        '科目マスタへデータが無い場合は、仮の初期データを設定
        mobj科目マスタ.ReadXml()
        ' Both masters must be loaded before any month is picked, because msubMakeGraph reads
        ' their rows for the legend and the columns.
        mobj部門マスタ.ReadXml()

        '印刷ダイアログの設定
        With Me.PrintDialog1
            .AllowPrintToFile = False
            .AllowSelection = False
            .AllowSomePages = False
            ' The dialog and the preview share PrintDocument1, so both paths end in the same
            ' PrintPage handler.
            .Document = PrintDocument1
            .ShowHelp = False
            .ShowNetwork = True
        End With

        'プレビューダイアログの設定
        With Me.PrintPreviewDialog1
            .WindowState = FormWindowState.Maximized
            .Document = PrintDocument1
            ' These rows depend on the internal layout of PrintPreviewDialog: a child named
            ' "toolStrip1" and this item order.
            ' Mono's PrintPreviewDialog has no "toolStrip1": its ToolBar (Controls(0)) holds the same
            ' first nine buttons (印刷, ズーム, -, 1 to 6 pages, -); 3 to 8 are hidden as above.
            If .Controls("toolStrip1") Is Nothing Then
                ' Buttons 3 to 8 are the six page-count choices, which suit this one-page document
                ' less than the single view.
                For intBtn As Integer = 3 To 8
                    CType(.Controls(0), ToolBar).Buttons(intBtn).Visible = False
                Next
            Else
                CType(.Controls("toolStrip1"), ToolStrip).Items(0).Visible = True    '印刷ボタン
                CType(.Controls("toolStrip1"), ToolStrip).Items(1).Visible = True    '次のページ
                CType(.Controls("toolStrip1"), ToolStrip).Items(2).Visible = True    '前のページ
                CType(.Controls("toolStrip1"), ToolStrip).Items(3).Visible = False   'ページレイアウト
                CType(.Controls("toolStrip1"), ToolStrip).Items(4).Visible = False   'ズーム
                CType(.Controls("toolStrip1"), ToolStrip).Items(5).Visible = False
                CType(.Controls("toolStrip1"), ToolStrip).Items(6).Visible = False   'ズームイン
                CType(.Controls("toolStrip1"), ToolStrip).Items(7).Visible = False   'ズームアウト
                CType(.Controls("toolStrip1"), ToolStrip).Items(8).Visible = False   'ズームスライダーバー
                CType(.Controls("toolStrip1"), ToolStrip).Items(9).Visible = True    '横ページ表示
                CType(.Controls("toolStrip1"), ToolStrip).Items(10).Visible = True   '縦ページ表示
                CType(.Controls("toolStrip1"), ToolStrip).Items(11).Visible = True   '閉じるボタン
            End If
        End With
        ' Gives the preview window the same icon as this form.
        Me.PrintPreviewDialog1.Icon = Me.Icon
    End Sub
#End Region

#Region " コントロールイベント "

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' メソッド  : cboYY_SelectedIndexChanged
    ' 機能      : 年コンボ選択時イベント
    ' 返り値    : 無し
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub cboYY_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboYY.SelectedIndexChanged
        ' Index 0 is the blank year, so any month list is removed and printing is disabled until a
        ' real year is chosen.
        If cboYY.SelectedIndex = 0 Then 'ブランクの場合
            cboMM.DataSource = Nothing
            btnPrint.Enabled = False
        Else
            ' Rebinding the month list can change its selected index, which runs the month handler
            ' and clears or redraws the picture for the new year.
            cboMM.DataSource = mobj実績データ.TsukiList(cboYY.SelectedValue.ToString, "")   'コンボボックスに月一覧を設定
        End If
    End Sub

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' メソッド  : cboMM_SelectedIndexChanged
    ' 機能      : 年月コンボ選択イベント
    ' 返り値    : 無し
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub cboMM_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboMM.SelectedIndexChanged
        ' Draws straight onto the visible control; this drawing is lost on the next repaint, which
        ' is why the bytes are also kept for picArea_Paint.
        Dim g As Graphics = Me.picArea.CreateGraphics
        Dim gBitmap As Bitmap
        Dim gg As Graphics
        Dim ms As System.IO.MemoryStream

        ' Index 0 is the blank month, and -1 an unbound list after the blank year, so the picture
        ' is cleared instead of drawn.
        If Me.cboMM.SelectedIndex <= 0 Then
            g.Clear(Color.White)
            btnPrint.Enabled = False
        Else
            ' Rendering into an off-screen bitmap of the control's size lets the same image go to
            ' the screen and into mbytBuffer.
            gBitmap = New Bitmap(Me.picArea.Width, Me.picArea.Height)
            gg = Graphics.FromImage(gBitmap)
            ' Zero offsets and pblnPrint False make msubMakeGraph clear to white and fill the
            ' whole bitmap.
            msubMakeGraph(gg, Me.picArea.Width, Me.picArea.Height, 0, 0, False)
            g.DrawImage(gBitmap, New Point(0, 0))

            ms = New System.IO.MemoryStream()
            gBitmap.Save(ms, System.Drawing.Imaging.ImageFormat.Bmp)
            ' Replaces the previous graph; the buffer is only refreshed here, so it keeps the size
            ' the picture box had when this month was picked.
            mbytBuffer = ms.ToArray()
            gg.Dispose()
            gBitmap.Dispose()
            ms.Dispose()
            ' Printing becomes available only after a graph has been drawn for a real month.
            btnPrint.Enabled = True
        End If
        g.Dispose()
    End Sub
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' メソッド  : btnClose_Click
    ' 機能      : 終了ボタン押下イベント
    ' 返り値    : 無し
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' メソッド  : picArea_Paint
    ' 機能      : 描画処理
    ' 返り値    : 無し
    ' 機能説明  : 月選択コンボで選択情報に応じた描画を行う
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub picArea_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picArea.Paint
        Dim bmp As Bitmap
        Dim ms As System.IO.MemoryStream

        ' Both combos must hold a value; during rebinding either can be Nothing, and then nothing
        ' is painted.
        If Not Me.cboYY.SelectedValue Is Nothing And Not Me.cboMM.SelectedValue Is Nothing Then 'DropDownListイベント処理中に選ばれる
            If Me.cboMM.SelectedIndex > 0 Then
                ' mbytBuffer has been filled whenever the month index is above 0, because that
                ' same state made the month handler store it.
                ms = New System.IO.MemoryStream(mbytBuffer)
                bmp = New Bitmap(ms)
                e.Graphics.DrawImage(bmp, New Point(0, 0))
                bmp.Dispose()
                ms.Dispose()
            End If
        End If
    End Sub

#End Region

#Region " クラスメソッド(private) "

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' メソッド  : msubMakeGraph
    ' 機能      : グラフ作成（目盛・描画領域の算出、タイトル・座標軸・凡例・グラフ棒描画）
    ' 返り値    : 無し
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub msubMakeGraph(ByVal pGraphics As Graphics, _
                              ByVal pintWidth As Integer, ByVal pintHeight As Integer, _
                              ByVal pintOffsetX As Integer, ByVal pintOffsetY As Integer, _
                              ByVal pblnPrint As Boolean)
        Dim obj月別実績 As cls月別実績
        ' Axis-label font; its size is matched by the font msubDrawAxis uses, so the margin
        ' reserved here fits the tick labels.
        Dim fontLabel As New Font("MS UI Gothic", 7)
        Dim fontJikan As New Font("MS UI Gothic", 9)
        Dim fontTitle As New Font("MS UI Gothic", 11, FontStyle.Bold)
        Dim fltLabelX As Single, fltLabelY As Single, fltNameY As Single
        Dim fltTitleW As Single, fltSampleW As Single
        Dim strText As String
        Dim i As Integer

        '画面表示の場合は白地に描画する
        If pblnPrint = False Then
            ' Printing skips the white fill so that only the margin area of the page gets drawn
            ' on.
            pGraphics.Clear(Color.White)
        End If

        ' Built from the selected year and month strings; it supplies the sales amounts, the cost
        ' rows and the maximum heights for the scale.
        obj月別実績 = New cls月別実績(cboYY.SelectedValue.ToString, cboMM.SelectedValue.ToString)

        '目盛間隔（部門別収益性年間推移グラフと同じ基準）
        Dim dblMaxRight As Double = obj月別実績.MaxPlusY
        Dim dblMaxMinus As Double = obj月別実績.MaxMinusY
        ' The total range decides the tick step: a top of 130 and a bottom of 10 give 140, so the
        ' step is 25.
        Dim dblMax As Double = dblMaxRight + dblMaxMinus
        Dim dblDy As Double
        Select Case True
            Case dblMax <= 120
                dblDy = 20
            Case dblMax <= 150
                dblDy = 25
            Case dblMax <= 400
                dblDy = 50
            Case Else
                dblDy = 100
        End Select
        ' Rounds each side up to whole steps: 130 / 25 = 5.2 gives 6 ticks, a top of 150, and 10 /
        ' 25 gives 1 tick, a bottom of 25.
        Dim intNP As Integer = Ceiling(dblMaxRight / dblDy)
        Dim intNM As Integer = Ceiling(dblMaxMinus / dblDy)
        mdblMaxYP = intNP * dblDy
        mdblMaxYM = intNM * dblDy

        '描画領域：左は目盛、上は単位と部門名、右はタイトルと凡例の分をあける
        fltLabelX = gfGetRectTextX(pGraphics, "10000", fontLabel, New StringFormat(StringFormatFlags.NoWrap))
        fltLabelY = gfGetRectTextY(pGraphics, "10000", fontLabel, New StringFormat(StringFormatFlags.NoWrap))
        fltNameY = gfGetRectTextY(pGraphics, "売上高", fontJikan, New StringFormat(StringFormatFlags.NoWrap))
        strText = Me.cboYY.SelectedValue.ToString & "年" & Me.cboMM.SelectedValue.ToString & "月度 事業部別収益性分析"
        ' Adds one text height to the title width as a right margin, the same gap msubDrawTitle
        ' leaves when it right-aligns the title.
        fltTitleW = gfGetRectTextX(pGraphics, strText, fontTitle, New StringFormat(StringFormatFlags.NoWrap)) _
                  + gfGetRectTextY(pGraphics, strText, fontTitle, New StringFormat(StringFormatFlags.NoWrap))
        fltSampleW = 0
        ' Finds the widest cost-item name in the legend, skipping row 0 as msubDrawSample does.
        For i = 1 To mobj科目マスタ.Rows.Count - 1
            strText = mobj科目マスタ.Rows(i).Item("科目名称").ToString
            fltSampleW = Max(fltSampleW, gfGetRectTextX(pGraphics, strText, fontJikan, New StringFormat(StringFormatFlags.NoWrap)))
        Next
        ' The legend needs a gap and a swatch, each one "売上高" wide, before the name, plus one text
        ' height of margin, matching where msubDrawSample draws them.
        fltSampleW = fltSampleW + gfGetRectTextX(pGraphics, "売上高", fontJikan, New StringFormat(StringFormatFlags.NoWrap)) * 2 + fltNameY

        ' Left leaves room for the tick labels and 10 pixels for tick marks; top leaves two label
        ' lines for the unit text and two name lines for department names above the bars.
        mrect = New Rectangle(pintOffsetX + fltLabelX + 10, pintOffsetY + fltLabelY * 2 + fltNameY * 2, 0, 0)
        ' The right edge stops before whichever is wider, the title block or the legend; the 100%
        ' frame then spans the full width.
        mrect.Width = pintOffsetX + pintWidth - Max(fltTitleW, fltSampleW) - mrect.Left
        ' Two label heights at the bottom hold the percentage labels of the horizontal axis.
        mrect.Height = pintOffsetY + pintHeight - fltLabelY * 2 - mrect.Top

        '目盛は棒に隠れないよう、棒の後に描画する
        msubDrawTitle(pGraphics, pintWidth, pintHeight, pintOffsetX, pintOffsetY)
        msubDrawData(pGraphics, obj月別実績)
        msubDrawAxis(pGraphics, intNP, intNM, dblDy, pintOffsetX, pintOffsetY)
        msubDrawSample(pGraphics)
    End Sub

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' メソッド  : msubDrawTitle
    ' 機能      : グラフタイトル描画
    ' 返り値    : 無し
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub msubDrawTitle(ByVal pGraphics As Graphics, _
                              ByVal pintWidth As Integer, ByVal pintHeight As Integer, _
                              ByVal pintOffsetX As Integer, ByVal pintOffsetY As Integer)
        Dim fontTitle As New Font("MS UI Gothic", 11, FontStyle.Bold)
        Dim strText As String
        Dim fltX As Single, fltY As Single, fltLeftMargin As Single

        strText = Me.cboYY.SelectedValue.ToString & "年" & Me.cboMM.SelectedValue.ToString & "月度 事業部別収益性分析"
        ' The title's X and Y extents also act as margins: the title ends one text height from the
        ' right edge of the area.
        fltX = gfGetRectTextX(pGraphics, strText, fontTitle, New StringFormat(StringFormatFlags.NoWrap))
        fltY = gfGetRectTextY(pGraphics, strText, fontTitle, New StringFormat(StringFormatFlags.NoWrap))
        ' pintOffsetX shifts the title into the page margins when printing; on screen it is 0.
        fltLeftMargin = pintWidth - fltX - fltY + pintOffsetX
        pGraphics.DrawString(strText, fontTitle, New SolidBrush(Color.Black), fltLeftMargin, pintOffsetY)

        fontTitle = New Font("MS UI Gothic", 10)
        strText = "横軸は各事業部の当月売上高の比率"
        ' The explanatory lines are indented one title height and sit at 2, 3, 4.5 and 5.5 title
        ' heights below the top, leaving a half-line gap between the two sentences.
        pGraphics.DrawString(strText, fontTitle, New SolidBrush(Color.Black), fltLeftMargin + fltY, pintOffsetY + 2 * fltY)
        strText = "を100%構成比で表しています。"
        pGraphics.DrawString(strText, fontTitle, New SolidBrush(Color.Black), fltLeftMargin + fltY, pintOffsetY + 3 * fltY)

        strText = "縦軸は各事業部の売上高を100%と"
        pGraphics.DrawString(strText, fontTitle, New SolidBrush(Color.Black), fltLeftMargin + fltY, pintOffsetY + CSng(4.5 * fltY))
        strText = "したコストの割合を表しています。"
        pGraphics.DrawString(strText, fontTitle, New SolidBrush(Color.Black), fltLeftMargin + fltY, pintOffsetY + CSng(5.5 * fltY))

    End Sub

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' メソッド  : msubDrawAxis
    ' 機能      : 座標軸（縦軸目盛・横軸目盛・ボーダー）描画
    ' 返り値    : 無し
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub msubDrawAxis(ByVal pGraphics As Graphics, _
                               ByVal pintNP As Integer, ByVal pintNM As Integer, _
                               ByVal pdblDy As Double, _
                               ByVal pintOffsetX As Integer, ByVal pintOffsetY As Integer)

        Dim fontLabel As New Font("MS UI Gothic", 7)
        Dim strText As String
        Dim rect As Rectangle
        Dim fltX As Single, fltY As Single
        Dim intLeft As Integer
        Dim i As Integer, intX As Integer

        strText = "売上高"
        fltX = gfGetRectTextX(pGraphics, strText, fontLabel, New StringFormat(StringFormatFlags.NoWrap))
        fltY = gfGetRectTextY(pGraphics, strText, fontLabel, New StringFormat(StringFormatFlags.NoWrap))
        ' Unit captions sit in the top-left corner of the area, above the plot rectangle, in the
        ' space msubMakeGraph reserved.
        pGraphics.DrawString("(売上・コスト)", fontLabel, New SolidBrush(Color.Black), pintOffsetX + 1, pintOffsetY + 1)       '単位表示
        pGraphics.DrawString("%", fontLabel, New SolidBrush(Color.Black), mrect.Left - 5, pintOffsetY + 1 + fltY)           '単位表示

        'Y軸メモリ追加
        For i = 0 To pintNP
            ' Tick values run from 0 up to the rounded top: with a step of 25 and 6 ticks, the
            ' labels are 0, 25 up to 150.
            strText = Format(i * pdblDy, "0")
            fltX = gfGetRectTextX(pGraphics, strText, fontLabel, New StringFormat(StringFormatFlags.NoWrap))
            fltY = gfGetRectTextY(pGraphics, strText, fontLabel, New StringFormat(StringFormatFlags.NoWrap))
            ' Right-aligns each label 8 pixels left of the plot and raises it by 0.4 of its height
            ' so it sits level with its 5-pixel tick mark.
            pGraphics.DrawString(strText, fontLabel, New SolidBrush(Color.Black), mrect.Left - 8 - fltX, mfintGetY(pdblDy * i) - CInt(fltY / 10 * 4))

            pGraphics.DrawLine(New Pen(Color.Black, 1), mrect.Left - 5, mfintGetY(pdblDy * i), mrect.Left, mfintGetY(pdblDy * i))
        Next
        ' Below-zero ticks are drawn only when some column has a negative part; their labels print
        ' the unsigned magnitude.
        If pintNM <> 0 Then
            For i = 0 To pintNM
                strText = Format(i * pdblDy, "0")
                fltX = gfGetRectTextX(pGraphics, strText, fontLabel, New StringFormat(StringFormatFlags.NoWrap))
                fltY = gfGetRectTextY(pGraphics, strText, fontLabel, New StringFormat(StringFormatFlags.NoWrap))
                pGraphics.DrawString(strText, fontLabel, New SolidBrush(Color.Black), mrect.Left - 8 - fltX, mfintGetY(-pdblDy * i) - CInt(fltY / 10 * 4))

                pGraphics.DrawLine(New Pen(Color.Black, 1), mrect.Left - 5, mfintGetY(-pdblDy * i), mrect.Left, mfintGetY(-pdblDy * i))
            Next
        End If

        'X軸線
        pGraphics.DrawLine(New Pen(Color.Black, 2), mfintGetX(0), mrect.Top, mfintGetX(0), mrect.Top + mrect.Height)

        'X軸目盛
        For i = 0 To 100 Step 20
            intX = mfintGetX(i)
            pGraphics.DrawLine(New Pen(Color.Black, 1), intX, mfintGetY(0), intX, mfintGetY(0) + 3)
            strText = Format(i, "0")
            fltX = gfGetRectTextX(pGraphics, strText, fontLabel, New StringFormat(StringFormatFlags.NoWrap))
            fltY = gfGetRectTextY(pGraphics, strText, fontLabel, New StringFormat(StringFormatFlags.NoWrap))
            ' The left edge is measured from the plain "100", so the longer caption for 100 starts
            ' where a centred "100" would and runs off to the right.
            intLeft = intX - fltX * 0.5
            If i = 100 Then
                strText = "100% (売上比率)"
            End If
            pGraphics.DrawString(strText, fontLabel, New SolidBrush(Color.Black), intLeft, mfintGetY(0) + 3)
        Next

        ' Frames only the 0% to 100% box; bars that exceed 100% of sales, or fall below zero,
        ' extend outside this frame.
        rect = New Rectangle(mfintGetX(0), mfintGetY(100), mfintGetX(100) - mfintGetX(0), mfintGetY(0) - mfintGetY(100))
        pGraphics.DrawRectangle(New Pen(Color.Black, 2), rect)

    End Sub

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' メソッド  : msubDrawSample
    ' 機能      : 財務諸表分析表よりサンプル棒グラフ描画
    ' 返り値    : 無し
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub msubDrawSample(ByVal pGraphics As Graphics)
        Dim fontJikan As New Font("MS UI Gothic", 9)
        Dim strText As String
        Dim fltY As Single, fltColorX As Single
        Dim rect As Rectangle
        Dim clrFill As Color
        Dim intTop As Integer
        Dim i As Integer

        strText = "売上高"
        ' The width of "売上高" sets both the gap before each swatch and the swatch width, as
        ' msubMakeGraph assumed when reserving the legend space.
        fltColorX = gfGetRectTextX(pGraphics, strText, fontJikan, New StringFormat(StringFormatFlags.NoWrap))
        fltY = gfGetRectTextY(pGraphics, strText, fontJikan, New StringFormat(StringFormatFlags.NoWrap))

        '※ i = 1  ⇒  売上高以降のコスト項目（売上高情報は除く）
        For i = 1 To mobj科目マスタ.Rows.Count - 1
            strText = mobj科目マスタ.Rows(i).Item("科目名称").ToString
            ' Item i sits 2.5 text heights above the previous one, counted up from the zero line,
            ' so legend entries stack upward in master order.
            rect = New Rectangle(mrect.Left + mrect.Width + fltColorX, mfintGetY(0) - fltY * 2.5 * i, fltColorX, fltY * 1.5)
            ' The master stores the colour as an ARGB integer.
            clrFill = Color.FromArgb(mobj科目マスタ.Rows(i).Item("表示色"))
            pGraphics.FillRectangle(New SolidBrush(clrFill), rect)
            pGraphics.DrawRectangle(New Pen(Color.Black, 1), rect)

            '前情報の処理で大きな文字サイズをセットしているので、バランス調整として、2.5 * の位置を補正する
            intTop = mfintGetY(0) - fltY * 2.5 * i + fltY * 1.5 / 2 - fltY / 2

            pGraphics.DrawString(strText, fontJikan, Brushes.Black, CInt(mrect.Left + mrect.Width + fltColorX * 2), intTop)
        Next

    End Sub

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' メソッド  : msubDrawData
    ' 機能      : グラフ棒・数値情報描画
    ' 返り値    : 無し
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub msubDrawData(ByVal pGraphics As Graphics, ByVal pcls月別実績 As cls月別実績)
        Dim strBumonCD As String
        Dim sumNext As Integer
        Dim sum As Integer = 0    ' 累計額（そのゾーンの各科目の合計額）
        Dim sums As Integer       ' 累計額（各科目の合計額）
        Dim sumt As Integer       ' 累計額（各科目＋前科目の合計額）
        Dim sume As Integer       ' 累計額（その科目のtop迄の合計額（マイナス項目算出時に使用））
        Dim intNb As Integer      ' 部別の実績データ保持
        Dim tblPM As DataTable      ' プラスマイナス情報保持テーブル
        Dim tbl As DataTable        ' 各科目データ(プラス/マイナス情報)保持テーブル
        Dim intW As Integer         ' 幅算出用ワーク
        Dim intH As Integer         ' 高さ算出用ワーク
        Dim rect As Rectangle
        Dim clrFill As Color
        Dim ix As Integer
        Dim i As Integer
        Dim intUriage As Integer

        '当月売上高の名前は"999"としており、対象月の売上高累計額を取得
        intNb = pcls月別実績("999")

        ' Columns are placed left to right in master order; sum is the running sales of the
        ' departments already drawn, and it marks the left edge of the next column.
        For ix = 0 To mobj部門マスタ.Rows.Count - 1                          ' 部門名ループ
            strBumonCD = mobj部門マスタ.Rows(ix).Item("コード").ToString  'コード『999』は際セット済
            ' Each department's own sales is the denominator for its cost heights, so every column
            ' is scaled to its own 100%.
            intUriage = pcls月別実績(strBumonCD)
            ' A department with zero or negative sales gets no column and does not advance sum, so
            ' the next column starts where the last one ended.
            If intUriage > 0 Then                               ' 部門名のコードに"0"が格納されていた場合、表示不要として取り除く
                ' 累計額算出（月別バンド幅（数値）算出）
                sumNext = sum + intUriage
                ' Width comes from the difference of the two mapped edges, not from intUriage alone.
                ' Adjacent bars therefore share an edge even after rounding. With a total of 1000
                ' and divisions of 600 and 400, the bars span 0-60% and 60-100%.
                intW = mfintGetX(sumNext * 100 / intNb) - mfintGetX(sum * 100 / intNb)
                ' ------------------------------------------------
                '                   プラス項目表示 処理
                ' ------------------------------------------------
                ' 各科目の金額情報取得
                tblPM = pcls月別実績.DataForGraph(strBumonCD, "+")
                ' A department with no plus rows gets no name label.
                If tblPM Is Nothing = False Then
                    sums = 0
                    ' Stacks the plus rows upward from zero. With sales of 200 and amounts of 50
                    ' and 100, the segments span 0 to 25% and 25% to 75%.
                    For i = 0 To tblPM.Rows.Count - 1
                        sumt = sums + CInt(tblPM.Rows(i).Item("金額"))
                        ' Height comes from the two mapped edges, like the width, so stacked
                        ' segments meet exactly even after the pixel rounding.
                        intH = mfintGetY(sums * 100 / intUriage) - mfintGetY(sumt * 100 / intUriage)
                        rect = New Rectangle(mfintGetX(sum * 100 / intNb), mfintGetY(sumt * 100 / intUriage), intW, intH)
                        clrFill = Color.FromArgb(tblPM.Rows(i).Item("表示色"))
                        pGraphics.FillRectangle(New SolidBrush(clrFill), rect)
                        pGraphics.DrawRectangle(New Pen(Color.Black, 1), rect)
                        sums = sumt
                    Next
                    ' After the loop, sums is the full plus stack, so the name is centred just
                    ' above the top of the column.
                    msubDrawBumonmei(pGraphics, mobj部門マスタ.Rows(ix).Item("部門名称").ToString, intW, mfintGetX(sum * 100 / intNb), mfintGetY(sums * 100 / intUriage))
                End If
                ' ------------------------------------------------
                '                   マイナス項目表示 処理
                ' ------------------------------------------------
                ' 各科目の金額情報取得
                tbl = pcls月別実績.DataForGraph(strBumonCD, "-")
                If tbl Is Nothing = False Then
                    sume = 0      ' topがプラス項目の高さ( mfintGetY(0) )と等しくなるよう初期化（この処理にてマイナス項目のアウトライン描画位置算出）
                    ' The minus rows stack from the zero line using the running total sume, in the
                    ' same column position and width as the plus part.
                    For i = 0 To tbl.Rows.Count - 1
                        sumt = sume + CInt(tbl.Rows(i).Item("金額"))
                        intH = mfintGetY(sume * 100 / intUriage) - mfintGetY(sumt * 100 / intUriage)
                        rect = New Rectangle(mfintGetX(sum * 100 / intNb), mfintGetY(sume * 100 / intUriage), intW, intH)
                        clrFill = Color.FromArgb(tbl.Rows(i).Item("表示色"))
                        pGraphics.FillRectangle(New SolidBrush(clrFill), rect)
                        pGraphics.DrawRectangle(New Pen(Color.Black, 1), rect)
                        sume = sumt
                    Next
                End If
                ' Advanced only after both parts are drawn, since both use sum as the column's
                ' left edge.
                sum = sumNext
            End If
        Next

    End Sub

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' メソッド  : msubDrawBumonmei
    ' 機能      : 部門名描画
    ' 返り値    : 無し
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub msubDrawBumonmei(ByVal pGraphics As Graphics, _
                                 ByVal pstrBumonmei As String, _
                                 ByVal pintWidth As Integer, _
                                 ByVal pintLeft As Integer, _
                                 ByVal pintBottom As Integer)
        Dim fontKoumoku As New Font("MS UI Gothic", 9)
        Dim fltX As Single, fltY As Single

        fltX = gfGetRectTextX(pGraphics, pstrBumonmei, fontKoumoku, New StringFormat(StringFormatFlags.NoWrap))
        fltY = gfGetRectTextY(pGraphics, pstrBumonmei, fontKoumoku, New StringFormat(StringFormatFlags.NoWrap))
        ' Centres the name over the column and lifts its top 1.2 text heights above the given
        ' bottom, so the text clears the bar; names wider than the column spill over its
        ' neighbours.
        pGraphics.DrawString(pstrBumonmei, fontKoumoku, Brushes.Black, CInt(pintLeft + pintWidth / 2 - fltX / 2), CInt(pintBottom - fltY * 1.2))
    End Sub

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' メソッド  : mfintGetY
    ' 機能      : 縦軸座標点設定処理
    ' 返り値    : 縦軸の座標値
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Function mfintGetY(ByVal pdblPercent As Double) As Integer
        ' Maps a percentage to a pixel row, with the top of the scale at mrect.Top and the bottom
        ' 10 pixels above the rect's bottom. With a height of 510 and a scale from -25 to 150, the
        ' value 0 maps to 500 - 500 / 175 * 25 = 428.57, row 429 below the top.
        Return CInt(mrect.Height - 10 - (mrect.Height - 10) / (mdblMaxYP + mdblMaxYM) * (pdblPercent + mdblMaxYM)) + mrect.Top
    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' メソッド  : mfintGetX
    ' 機能      : 横軸座標点設定処理
    ' 返り値    : 横軸の座標値
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Function mfintGetX(ByVal pdblPercent As Double) As Integer
        ' Maps 0 to 100% onto the width of the plot; with a width of 800, 60% lands 480 pixels
        ' right of mrect.Left.
        Return CInt(mrect.Width / 100 * pdblPercent) + mrect.Left
    End Function

#Region " 印刷機能関連 "
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' メソッド  : btnPrint_Click
    ' 機能      : 印刷ボタンイベント処理 
    ' 返り値    : 無し
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' Both printing and preview are blocked without a valid license, so the Shift check below
        ' is never reached then.
        If gclsLicense.LicenseIsValid = False Then
            'ライセンス登録がない場合
            MessageBox.Show("トライアル版のため印字処理はできません。", _
                            "ライセンスエラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        '印刷ボタン押下時、シフトキーを押しながら押下された場合は、プレビュー。そうでない場合は、プリント
        If mblnShift = True Then
            ' Clearing the flag here means a second click without pressing Shift again prints
            ' instead of previewing.
            mblnShift = False
            msubPreview()
        Else
            If storedPageSettings Is Nothing = True Then
                storedPageSettings = New System.Drawing.Printing.PageSettings
                storedPageSettings.Landscape = True
                PrintDocument1.DefaultPageSettings = storedPageSettings
            End If
            storedPageSettings.Landscape = True
            PrintDocument1.DefaultPageSettings = storedPageSettings
            With PrintDialog1.PrinterSettings
                ' Opens the whole page range, even though PrintPage always ends after one page.
                .MaximumPage = 9999
                .MinimumPage = 1
                .FromPage = 1
                .ToPage = 9999
            End With
            If PrintDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Re-applied after the dialog so that the landscape settings hold for the job that
                ' is about to run.
                PrintDocument1.DefaultPageSettings = storedPageSettings
                PrintDocument1.PrinterSettings = Me.PrintDialog1.PrinterSettings
                ' The standard controller prints without the progress window that WinForms shows
                ' by default.
                PrintDocument1.PrintController = New System.Drawing.Printing.StandardPrintController
                PrintDocument1.Print()
            End If
        End If
    End Sub

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' メソッド  : msubPreview
    ' 機能      : グラフプレビュー用処理 
    ' 返り値    : 無し
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub msubPreview()
        If storedPageSettings Is Nothing = True Then
            storedPageSettings = New System.Drawing.Printing.PageSettings
            storedPageSettings.Landscape = True
            PrintDocument1.DefaultPageSettings = storedPageSettings
        End If
        storedPageSettings.Landscape = True
        PrintDocument1.DefaultPageSettings = storedPageSettings
        Try
            ' Resets the preview to the first page each time it opens.
            PrintPreviewDialog1.PrintPreviewControl.StartPage = 0
            PrintPreviewDialog1.ShowDialog()
        Catch ex As Exception
            Dim errorMsg As String = ""
            errorMsg &= "プログラム名＝" & Me.Name & System.Environment.NewLine & System.Environment.NewLine
            ' The message names cmdPreview_Click, not this method; keep this in mind when tracing
            ' a reported error.
            errorMsg &= "プロセジャ名＝ cmdPreview_Click " & System.Environment.NewLine & System.Environment.NewLine
            errorMsg &= ex.Message
            MessageBox.Show(errorMsg, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' メソッド  : PrintDocument1_PrintPage
    ' 機能      : グラフ印刷時写像情報設定
    ' 返り値    : 無し
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim g As Graphics = e.Graphics
        ' Renders the graph fresh into the margin bounds, offset by the left and top margins; True
        ' skips the white fill.
        msubMakeGraph(g, e.MarginBounds.Width, e.MarginBounds.Height, e.MarginBounds.Left, e.MarginBounds.Top, True)


        ' The chart always fits on one page, so the job ends after this call.
        e.HasMorePages = False
    End Sub
#End Region

#End Region

End Class
