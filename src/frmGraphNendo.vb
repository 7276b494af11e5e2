''' <summary>
''' Prints or previews one landscape chart page for each department the user ticks. Load reads the
''' subject and department masters, fills the year and department lists, and sets up both print
''' dialogs. Choosing a year fills the month list, and choosing a month derives the twelve-month
''' period in mdteFrom and mdteTo and the fiscal-year number in lblNendo, which all drawing code
''' reads. Print and Preview validate through mfblnCheckData, reset mintPage and start
''' PrintDocument1, whose PrintPage handler draws one department per call. Each of the four chart
''' panels picks a step size and sizes its scale, then draws gridlines, bars and labels through the
''' shared mfsngGetY mapping.
''' </summary>
Public Class frmGraphNendo
    ''' <summary>
    ''' Results data; here it supplies the year and month lists for the two combos.
    ''' </summary>
    Private mobj実績データ As New cls実績データ
    ''' <summary>
    ''' Department master; its rows become the department check list, after the company-total entry.
    ''' </summary>
    Private mobj部門マスタ As New cls部門マスタ
    ''' <summary>
    ''' Subject master, read in Load; mfsngDrawSample builds the legend from its rows, skipping row
    ''' 0.
    ''' </summary>
    Private mobj科目マスタ As New cls科目マスタ
    ''' <summary>
    ''' First month of the period, always eleven months before mdteTo; both are set only by the
    ''' month handler.
    ''' </summary>
    Private mdteFrom As System.DateTime
    ''' <summary>
    ''' First day of the closing month that ends the period; mdteFrom and both labels are derived
    ''' from it.
    ''' </summary>
    Private mdteTo As System.DateTime
    ''' <summary>
    ''' Pages printed so far in the current job. It is reset to 0 before each print or preview and
    ''' after the last page, and PrintPage uses it to pick the department for the page.
    ''' </summary>
    Private mintPage As Integer
    ''' <summary>
    ''' Page settings reused by print and preview; both buttons force Landscape on before handing
    ''' them to PrintDocument1.
    ''' </summary>
    Private storedPageSettings As New System.Drawing.Printing.PageSettings
    Private storedPrinterSettings As New System.Drawing.Printing.PrinterSettings

    '文字列データとそれに対応するキーの値を持つクラス
    Private Class MyCheckBoxItem
        ''' <summary>
        ''' Display name, shown in the department list and drawn as the page heading.
        ''' </summary>
        Public NM As String
        ''' <summary>
        ''' Department code handed to the data classes for each chart.
        ''' </summary>
        Public CD As String
        '文字列の値を返す
        Public Overrides Function ToString() As String
            ' The CheckedListBox shows each item through ToString, so the list displays names
            ' while the codes stay hidden.
            Return NM
        End Function
        ''' <summary>
        ''' Takes the code first and the name second, the reverse of the field order.
        ''' </summary>
        Public Sub New(ByVal pCD As String, _
                       ByVal pNM As String)
            NM = pNM
            CD = pCD
        End Sub
    End Class

    Private Sub frmGraphNendo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Both masters must be loaded here: the department list below and the legend on every page
        ' read their rows.
        mobj科目マスタ.ReadXml()
        mobj部門マスタ.ReadXml()

        '年コンボにデータソースをセット
        cboYY.DataSource = mobj実績データ.NenList("")
        ' lblNendo later holds a plain year number that the prior-period chart converts with CInt,
        ' so it stays blank until a month is chosen.
        lblNendo.Text = ""
        lblFromTo.Text = ""

        Dim intIdx As Integer
        With chklistboxBumon
            .Items.Clear()
            ' "999" is the company-total entry, passed to the data classes like any department
            ' code.
            .Items.Add(New MyCheckBoxItem("999", "全社計"))
            ' Departments follow master row order, which is also the order in which their pages
            ' print.
            For intIdx = 0 To mobj部門マスタ.Rows.Count - 1
                .Items.Add(New MyCheckBoxItem(mobj部門マスタ.Rows(intIdx).Item("コード").ToString, mobj部門マスタ.Rows(intIdx).Item("部門名称").ToString))
            Next
        End With

        '印刷ダイアログを作成
        With Me.PrintDialog1
            'ファイルに出力するチェックボックスは表示しない
            .AllowPrintToFile = False
            '[選択した部分]ラジオボタンは使用不可にする
            .AllowSelection = False
            '[ページ指定]ラジオボタンは使用不可にする
            .AllowSomePages = False
            'ドキュメント名を設定
            .Document = Me.PrintDocument1
            'ヘルプボタンを表示しない
            .ShowHelp = False
            'ネットワークボタンは有効にする
            .ShowNetwork = True
        End With

        'プレビューダイヤログ設定
        With Me.PrintPreviewDialog1
            ' Maximized so that a landscape page shows at a usable size.
            .WindowState = FormWindowState.Maximized
            .Document = Me.PrintDocument1
            ' Item 0 of the preview toolbar is the print button, shown only for a valid licence so
            ' trial users cannot print from the preview. This depends on the dialog's internal
            ' toolbar name "toolStrip1" and the order of its items.
            ' Mono's PrintPreviewDialog has no "toolStrip1": its ToolBar (Controls(0)) holds the same
            ' first nine buttons (印刷, ズーム, -, 1 to 6 pages, -); 3 to 8 are hidden as above.
            If .Controls("toolStrip1") Is Nothing Then
                ' Indexes 3 to 8 are hidden and index 0 follows the licence, so the ToolBar must
                ' hold at least nine buttons.
                For intBtn As Integer = 3 To 8
                    CType(.Controls(0), ToolBar).Buttons(intBtn).Visible = False
                Next
                CType(.Controls(0), ToolBar).Buttons(0).Visible = gclsLicense.LicenseIsValid          '印刷
            Else
                ' These indexes need a ToolStrip of at least twelve items. Items 3 to 8 are
                ' hidden, and the rest other than print are forced visible.
                CType(.Controls("toolStrip1"), ToolStrip).Items(0).Visible = gclsLicense.LicenseIsValid          '印刷     
                CType(.Controls("toolStrip1"), ToolStrip).Items(1).Visible = True
                CType(.Controls("toolStrip1"), ToolStrip).Items(2).Visible = True
                CType(.Controls("toolStrip1"), ToolStrip).Items(3).Visible = False
                CType(.Controls("toolStrip1"), ToolStrip).Items(4).Visible = False
                CType(.Controls("toolStrip1"), ToolStrip).Items(5).Visible = False
                CType(.Controls("toolStrip1"), ToolStrip).Items(6).Visible = False
                CType(.Controls("toolStrip1"), ToolStrip).Items(7).Visible = False
                CType(.Controls("toolStrip1"), ToolStrip).Items(8).Visible = False
                CType(.Controls("toolStrip1"), ToolStrip).Items(9).Visible = True
                CType(.Controls("toolStrip1"), ToolStrip).Items(10).Visible = True
                CType(.Controls("toolStrip1"), ToolStrip).Items(11).Visible = True
            End If

        End With

        'アイコン設定
        Me.PrintPreviewDialog1.Icon = Me.Icon

    End Sub

    ''' <summary>
    ''' A year choice only refills the month list. The period and labels are derived in the month
    ''' handler, so the year alone never changes mdteFrom or mdteTo.
    ''' </summary>
    Private Sub cboYY_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboYY.SelectedIndexChanged
        ' Index 0 of the year list counts as no selection. It clears the month list and both
        ' period labels, and mfblnCheckData uses the same rule.
        If cboYY.SelectedIndex = 0 Then
            'データバインドを切断
            cboMM.DataSource = Nothing
            lblFromTo.Text = ""
            lblNendo.Text = ""
        Else
            '月コンボにデータソースをセット
            cboMM.DataSource = mobj実績データ.TsukiList(cboYY.SelectedValue.ToString, "")
        End If
    End Sub

    ''' <summary>
    ''' Derives the fiscal period that ends at the closing month and contains the chosen month, then
    ''' fills both labels.
    ''' </summary>
    Private Sub cboMM_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboMM.SelectedIndexChanged
        ' Index 0 of the month list counts as no selection, and so does -1 once the blank year
        ' unbinds the list. The period labels are cleared.
        If cboMM.SelectedIndex <= 0 Then
            lblFromTo.Text = ""
            lblNendo.Text = ""
            Exit Sub
        End If
        Dim obj決算月データ As New cls決算月データ
        ' The closing-month settings are read again on every month change. Only Rows(0) is used,
        ' for the closing month and the year-label pattern.
        obj決算月データ.ReadXml()

        '決算期間
        If CInt(cboMM.SelectedValue.ToString) <= CInt(obj決算月データ.Rows(0).Item("決算月").ToString) Then
            ' A month at or before the closing month ends the period in the chosen year, and a
            ' later month ends it in the next year. Example: closing month 3 and year 2009 give
            ' 2009/3 for month 2 but 2010/3 for month 5.
            mdteTo = DateSerial(CInt(cboYY.SelectedValue.ToString), CInt(obj決算月データ.Rows(0).Item("決算月").ToString), 1)
        Else
            mdteTo = DateSerial(CInt(cboYY.SelectedValue.ToString) + 1, CInt(obj決算月データ.Rows(0).Item("決算月").ToString), 1)
        End If
        ' mdteFrom and mdteTo are set only here and are read when drawing, so a month must be
        ' chosen before preview or print.
        mdteFrom = DateAdd(DateInterval.Month, -11, mdteTo)
        ' From is eleven months before To, so the period covers twelve whole months. To 2010/3
        ' gives From 2009/4 and the label 2009年4月～2010年3月.
        lblFromTo.Text = mdteFrom.Year.ToString & "年" & mdteFrom.Month & "月～" & mdteTo.Year.ToString & "年" & mdteTo.Month.ToString & "月"
        ' "期首" labels the fiscal year by its start year (2009 in the example above), any other
        ' pattern by its end year (2010).
        If obj決算月データ.Rows(0).Item("年度パターン").ToString = "期首" Then
            ' For To 2010/3 this shows 2009.
            lblNendo.Text = mdteFrom.Year.ToString
        Else
            ' For To 2010/3 this shows 2010.
            lblNendo.Text = mdteTo.Year.ToString
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The steps run in this order: licence check, input check, page settings, then the printer
    ''' dialog. Printing starts only if the dialog returns OK.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click

        ' Trial licences are refused here as well as in the preview toolbar.
        If Not gclsLicense.LicenseIsValid Then
            System.Windows.Forms.MessageBox.Show("トライアル版のため印字処理はできません。", "ライセンスエラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        'チェック処理
        If Not mfblnCheckData() Then
            Exit Sub
        End If

        With Me
            If Me.storedPageSettings Is Nothing Then
                Me.storedPageSettings = New Printing.PageSettings
                Me.storedPageSettings.Landscape = True

                ' Margins are in hundredths of an inch, so 50 is half an inch on each side.
                Me.storedPageSettings.Margins.Top = 50
                Me.storedPageSettings.Margins.Bottom = 50
                Me.storedPageSettings.Margins.Left = 50
                Me.storedPageSettings.Margins.Right = 50

                Me.PrintDocument1.DefaultPageSettings = Me.storedPageSettings
            End If
            ' Landscape is forced on every print, whatever the stored settings hold.
            storedPageSettings.Landscape = True
            Me.PrintDocument1.DefaultPageSettings = Me.storedPageSettings

            ' The page range is opened wide and Load hides the page-range choice, so the whole job
            ' prints each time.
            With Me.PrintDialog1.PrinterSettings
                .MaximumPage = 9999
                .MinimumPage = 1
                .FromPage = 1
                .ToPage = 9999
            End With

            '印刷ダイアログを表示する
            If Me.PrintDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                'PrintDocumentオブジェクトのデフォルトのページ設定（余白、用紙、プリンタの設定）
                'PrintDocumentに、既定のページ設定を指定する
                Me.PrintDocument1.DefaultPageSettings = Me.storedPageSettings
                'プリンタの設定（PrintDialogで選択されたプリンタ）先ほどのDefaultPageSettings
                'の設定は「自分のプリンタ」に対して有効である。実際に印刷を行うプリンタと
                'DefaultPageSettingsの設定を一致させなければならない。
                Me.PrintDocument1.PrinterSettings = Me.PrintDialog1.PrinterSettings

                'PrintControllerを指定する
                Me.PrintDocument1.PrintController = New Printing.StandardPrintController

                'ページをカウントする変数を初期化する
                mintPage = 0
                '印刷の開始
                PrintDocument1.Print()
            End If
        End With
    End Sub

    ''' <summary>
    ''' There is no licence check here. A trial user may preview, and Load has hidden the preview's
    ''' print button for that case.
    ''' </summary>
    Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click
        'チェック処理
        If Not mfblnCheckData() Then
            Exit Sub
        End If

        With Me
            If Me.storedPageSettings Is Nothing Then
                Me.storedPageSettings = New Printing.PageSettings
                Me.storedPageSettings.Landscape = True
                Me.PrintDocument1.DefaultPageSettings = Me.storedPageSettings
            End If
            ' Only the top and left margins are set here; bottom and right keep whatever
            ' storedPageSettings already holds.
            storedPageSettings.Landscape = True
            Me.storedPageSettings.Margins.Top = 50
            Me.storedPageSettings.Margins.Left = 50

            Me.PrintDocument1.DefaultPageSettings = Me.storedPageSettings
            ' Mono's preview draws every page on an upright sheet of the paper size whatever
            ' Landscape says, so there the preview gets a copy with the paper turned instead.
            If Type.GetType("Mono.Runtime") IsNot Nothing Then
                ' Working on a clone leaves storedPageSettings untouched, so a later print still
                ' sees Landscape True with the original paper.
                Dim objPage As Printing.PageSettings = Me.storedPageSettings.Clone()
                ' Width and height trade places, so a 827 by 1169 paper becomes 1169 by 827 and is
                ' drawn upright in landscape proportions.
                objPage.PaperSize = New Printing.PaperSize(objPage.PaperSize.PaperName, objPage.PaperSize.Height, objPage.PaperSize.Width)
                objPage.Landscape = False
                Me.PrintDocument1.DefaultPageSettings = objPage
            End If
            ' Errors raised while the preview renders its pages land in the Catch below and are
            ' reported with the form name.
            Try
                ' Opens the preview on the first page every time.
                Me.PrintPreviewDialog1.PrintPreviewControl.StartPage = 0
                'ページをカウントする変数を初期化する
                mintPage = 0
                ' ShowDialog blocks until the preview closes, and PrintPage runs during it to
                ' build the pages.
                PrintPreviewDialog1.ShowDialog()

            Catch ex As System.Exception
                Dim strMsg As String
                strMsg = ""
                strMsg = strMsg & "プログラム名＝" & Me.Name & System.Environment.NewLine & System.Environment.NewLine
                strMsg = strMsg & "プロセジャ名＝ cmdPreview_Click " & System.Environment.NewLine & System.Environment.NewLine
                strMsg = strMsg & ex.Message
                System.Windows.Forms.MessageBox.Show(strMsg, "エラー", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            End Try

        End With
    End Sub

    ''' <summary>
    ''' Checks year, month and departments in that order. The first missing choice shows a warning
    ''' and returns False; True means PrintPage has every input it reads.
    ''' </summary>
    Private Function mfblnCheckData() As Boolean
        If cboYY.SelectedIndex = 0 Then
            MessageBox.Show("年は必ず指定してください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If
        If cboMM.SelectedIndex = 0 Then
            MessageBox.Show("月は必ず指定してください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If
        ' At least one department must be ticked, since each page takes its department from
        ' CheckedIndices.
        If chklistboxBumon.CheckedIndices Is Nothing OrElse chklistboxBumon.CheckedIndices.Count <= 0 Then
            MessageBox.Show("部門は必ず指定してください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Runs once per page. Each call raises mintPage, takes the department at that position among
    ''' the ticked items and draws its page, then sets HasMorePages until every ticked department
    ''' has had a page.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim g As Graphics
        Dim fnt As Font

        g = e.Graphics
        '印刷ページ加算
        mintPage = mintPage + 1
        ' CheckedIndices are in list order, so pages follow the list, with the company total first
        ' when it is ticked. mintPage is 1-based here.
        Dim intIdx As Integer = chklistboxBumon.CheckedIndices(mintPage - 1)
        ' The item comes back as the MyCheckBoxItem added in Load, giving the code for the data
        ' classes and the name for the heading.
        Dim myItem As MyCheckBoxItem = chklistboxBumon.Items(intIdx)
        Dim strCD As String = myItem.CD
        Dim strNM As String = myItem.NM

        '部門名
        fnt = New Font("MS UI Gothic", 11, FontStyle.Bold)
        ' sngX centres the heading. sngY, measured for the name, then serves as the spacing unit
        ' for every gap on the page.
        Dim sngX As Single = gfGetRectTextX(g, strNM, fnt, New StringFormat(StringFormatFlags.NoWrap))
        Dim sngY As Single = gfGetRectTextY(g, strNM, fnt, New StringFormat(StringFormatFlags.NoWrap))
        ' The name is centred across the margin width at the margin top.
        g.DrawString(strNM, _
                     fnt, _
                     New SolidBrush(Color.Black), _
                     CInt(e.MarginBounds.Left + e.MarginBounds.Width / 2 - sngX / 2), _
                     e.MarginBounds.Top)

        ' The legend is drawn first because its width decides how much room the charts get.
        Dim sngSampleWidth As Single
        sngSampleWidth = mfsngDrawSample(e, g)

        ' The right-hand charts and two gaps of sngY share the width left after the legend width
        ' returned by mfsngDrawSample. The monthly charts get 70% and the comparison charts 30%.
        Dim sngMaxRightW As Single = e.MarginBounds.Width - sngSampleWidth - sngY * 2
        '最大右幅
        Dim intRectYPW As Integer = sngMaxRightW * 0.7
        ' Example: margin width 1000, legend 150 and sngY 20 give 1000 - 150 - 40 = 810, split
        ' into 567 and 243.
        Dim intRectYMW As Integer = sngMaxRightW * 0.3


        ' The height left after three gaps of sngY (two above the current-period row, one between
        ' the rows) is split evenly between the current-period row and the prior-period row.
        Dim sngRestH As Single = e.MarginBounds.Height - sngY * 3
        '残り高さ 

        Dim intRectH As Integer = sngRestH / 2
        Dim rectLeftT As Drawing.Rectangle
        Dim rectRightT As Drawing.Rectangle
        Dim rectLeftK As Drawing.Rectangle
        Dim rectRightK As Drawing.Rectangle

        ' Both top panels start two gaps below the margin top, the band where the department name
        ' sits.
        rectLeftT = New System.Drawing.Rectangle(e.MarginBounds.Left, e.MarginBounds.Top + sngY * 2, intRectYPW, intRectH)
        ' The lower row starts one row height plus one gap below the upper row.
        rectLeftK = New System.Drawing.Rectangle(e.MarginBounds.Left, e.MarginBounds.Top + sngY * 2 + intRectH + sngY, intRectYPW, intRectH)
        ' The right-hand charts start one sngY gap to the right of the left-hand charts.
        rectRightT = New System.Drawing.Rectangle(e.MarginBounds.Left + sngY + intRectYPW, e.MarginBounds.Top + sngY * 2, intRectYMW, intRectH)
        rectRightK = New System.Drawing.Rectangle(e.MarginBounds.Left + sngY + intRectYPW, e.MarginBounds.Top + sngY * 2 + intRectH + sngY, intRectYMW, intRectH)

        ' Each outer panel gets a thin frame, and each chart draws its own plot frame inside it.
        g.DrawRectangle(New Pen(Color.Black, 0.2F), rectLeftT)
        g.DrawRectangle(New Pen(Color.Black, 0.2F), rectLeftK)
        g.DrawRectangle(New Pen(Color.Black, 0.2F), rectRightT)
        g.DrawRectangle(New Pen(Color.Black, 0.2F), rectRightK)

        ' The type strings are more than labels. "今期" and "前期" choose the current or shifted
        ' period in msubMakeGraphKakutuki, while "当月" and "期累計" are passed into cls比較実績 and also
        ' choose the axis captions.
        msubMakeGraphKakutuki(g, rectLeftT, "今期", strCD)
        msubMakeGraphKakutuki(g, rectLeftK, "前期", strCD)
        msubMakeGraphZennenHikaku(g, rectRightT, "当月", strCD)
        msubMakeGraphZennenHikaku(g, rectRightK, "期累計", strCD)

        ' Trial output gets a large red watermark across the middle of every page.
        If Not gclsLicense.LicenseIsValid Then
            ' The watermark starts at x 0 rather than at the margin, and is centred vertically on
            ' the margin area.
            fnt = New Font("MS UI Gothic", 250)
            Dim strOut As String = "サンプル"
            Dim sx As Single = gfGetRectTextX(g, strOut, fnt, New StringFormat(StringFormatFlags.NoWrap))
            Dim sy As Single = gfGetRectTextY(g, strOut, fnt, New StringFormat(StringFormatFlags.NoWrap))
            g.DrawString(strOut, _
                                     fnt, _
                                     New SolidBrush(Color.Red), _
                                     0, e.MarginBounds.Top + e.MarginBounds.Height / 2 - sy / 2)
            ''設定ファイル（SMG1.license.xml）に存在する場合のみ処理
            fnt = New Font("MS UI Gothic", 9)
            ' Each optional footer text is drawn only when the licence object returns a value.
            strOut = gclsLicense.Comment
            If strOut IsNot Nothing Then
                sx = gfGetRectTextX(g, strOut, fnt, New StringFormat(StringFormatFlags.NoWrap))
                sy = gfGetRectTextY(g, strOut, fnt, New StringFormat(StringFormatFlags.NoWrap))
                '顧客コメントを印字
                g.DrawString(strOut, _
                             fnt, _
                             New SolidBrush(Color.Black), _
                             e.MarginBounds.Left / 2, e.MarginBounds.Height + e.MarginBounds.Top * 2)
            End If
            ''設定ファイル（SMG1.license.xml）に存在する場合のみ処理
            fnt = New Font("MS UI Gothic", 9)
            strOut = gclsLicense.CopyRight
            If strOut IsNot Nothing Then
                sx = gfGetRectTextX(g, strOut, fnt, New StringFormat(StringFormatFlags.NoWrap))
                sy = gfGetRectTextY(g, strOut, fnt, New StringFormat(StringFormatFlags.NoWrap))
                '著作権を印字
                g.DrawString(strOut, _
                             fnt, _
                             New SolidBrush(Color.Black), _
                             e.MarginBounds.Width - sx + e.MarginBounds.Left, e.MarginBounds.Height + e.MarginBounds.Top * 2)
            End If
        Else
            If gclsLicense.LicenseIsValid Then
                'ライセンスキーが合っていたら、ライセンス情報を表示
                '会社名印字処理
                fnt = New Font("MS UI Gothic", 12, FontStyle.Bold)
                ' The company name sits at half the left margin, and its text ends at the middle
                ' of the top margin.
                Dim strOut As String = gclsLicense.Company
                Dim sx As Single = gfGetRectTextX(g, strOut, fnt, New StringFormat(StringFormatFlags.NoWrap))
                Dim sy As Single = gfGetRectTextY(g, strOut, fnt, New StringFormat(StringFormatFlags.NoWrap))
                '会社名を印字
                g.DrawString(strOut, _
                             fnt, _
                             New SolidBrush(Color.Black), _
                                 e.MarginBounds.Left / 2, e.MarginBounds.Top * 0.5 - sy)

                fnt = New Font("MS UI Gothic", 9)
                strOut = gclsLicense.Comment
                sx = gfGetRectTextX(g, strOut, fnt, New StringFormat(StringFormatFlags.NoWrap))
                sy = gfGetRectTextY(g, strOut, fnt, New StringFormat(StringFormatFlags.NoWrap))
                '顧客コメントを印字
                g.DrawString(strOut, _
                             fnt, _
                             New SolidBrush(Color.Black), _
                                    e.MarginBounds.Left / 2, e.MarginBounds.Height + e.MarginBounds.Top * 2)

                fnt = New Font("MS UI Gothic", 9)
                strOut = gclsLicense.CopyRight
                sx = gfGetRectTextX(g, strOut, fnt, New StringFormat(StringFormatFlags.NoWrap))
                sy = gfGetRectTextY(g, strOut, fnt, New StringFormat(StringFormatFlags.NoWrap))
                '著作権を印字
                g.DrawString(strOut, _
                             fnt, _
                             New SolidBrush(Color.Black), _
                                                                 e.MarginBounds.Width - sx + e.MarginBounds.Left, e.MarginBounds.Height + e.MarginBounds.Top * 2)

            End If
        End If
        '印刷ページ数 = 選択した部門数だったら、印刷を停止
        If mintPage = chklistboxBumon.CheckedIndices.Count Then
            ' Resetting here lets the next preview or print start again from the first ticked
            ' department.
            e.HasMorePages = False
            mintPage = 0
        Else
            ' Example: with three departments ticked, the handler runs three times and sets True,
            ' True, then False.
            e.HasMorePages = True
        End If
    End Sub

    ''' <summary>
    ''' Draws one month-by-month panel. It loads the data for the current or prior period, sizes a
    ''' plot area inside prect and picks a percentage scale, then draws the axis, the bars and the
    ''' axis again.
    ''' </summary>
    Private Sub msubMakeGraphKakutuki(ByVal g As System.Drawing.Graphics, ByVal prect As System.Drawing.Rectangle, ByVal pstrType As String, ByVal pstr部門コード As String)
        Dim dte対象 As System.DateTime
        Dim obj年度別実績 As cls年度別実績

        ' The target date is the first day of the chosen calendar month, not a fiscal month.
        dte対象 = DateSerial(CInt(cboYY.SelectedValue.ToString), CInt(cboMM.SelectedValue.ToString), 1)
        If pstrType = "今期" Then
            ' The current panel uses lblNendo, mdteFrom and the target month exactly as the month
            ' handler left them.
            obj年度別実績 = New cls年度別実績(pstr部門コード, lblNendo.Text, mdteFrom, dte対象)
        Else
            ' The prior-year panel uses the fiscal year label minus one and shifts both dates back
            ' a year. lblNendo.Text must be numeric, which holds only after a month is chosen.
            obj年度別実績 = New cls年度別実績(pstr部門コード, (CInt(lblNendo.Text) - 1).ToString, DateAdd(DateInterval.Year, -1, mdteFrom), DateAdd(DateInterval.Year, -1, dte対象))
        End If

        Dim fnt As Font
        fnt = New Font("MS UI Gothic", 10)
        ' Sample text, used only to measure the widest axis label the scale is expected to
        ' produce.
        Dim strSpan As String = "10000%%"
        Dim sngSX As Single = gfGetRectTextX(g, strSpan, fnt, New StringFormat(StringFormatFlags.NoWrap))
        Dim sngSY As Single = gfGetRectTextY(g, strSpan, fnt, New StringFormat(StringFormatFlags.NoWrap))
        Dim intSX As Integer = sngSX
        ' Single values are rounded into Integer here; intSY is twice the measured text height.
        Dim intSY As Integer = sngSY * 2
        ' Example: a 567 by 320 panel, label width 60 and text height 14 give intSY 28. That makes
        ' a plot 477 wide (567 - 90) and 264 high (320 - 56), inset 60 from the left and 28 from
        ' the top.
        Dim rectData As System.Drawing.Rectangle
        ' rectData reserves the width of the widest expected axis label ("10000%%") on the left
        ' and half that width on the right, plus twice the text height at top and bottom for the
        ' title and month labels.
        rectData = New Rectangle(intSX + prect.Left, intSY + prect.Top, prect.Width - intSX * 1.5, prect.Height - intSY * 2)
        '網掛け
        g.DrawRectangle(New Pen(Color.Black, 0.5), rectData)

        ' The title is centred in the outer panel, half a text height below its top.
        Dim strTitle As String = pstrType & " 月別"
        sngSX = gfGetRectTextX(g, strTitle, fnt, New StringFormat(StringFormatFlags.NoWrap))
        sngSY = gfGetRectTextY(g, strTitle, fnt, New StringFormat(StringFormatFlags.NoWrap))
        '見出し
        g.DrawString(strTitle, _
                     fnt, _
                     New SolidBrush(Color.Black), _
                     CInt(prect.Left + prect.Width / 2 - sngSX / 2), _
                     CInt(prect.Top + (sngSY * 0.5)))

        Dim dblMaxRight As Double = obj年度別実績.MaxPlusY
        Dim dblMaxMinus As Double = obj年度別実績.MaxMinusY
        ' The span adds both extents, so a large negative extent also coarsens the step.
        Dim dblMax As Double = (dblMaxRight + dblMaxMinus)
        Dim dblDy As Double

        '１５分割
        '3% 5% 10% 20% 25% 40% 50% 60% 75% 80% 100% 125% 150% 200% 250% 
        Select Case True
            ' The step depends on the whole span, positive plus negative. Example: MaxPlusY 130,
            ' MaxMinusY 0 gives span 130, step 25, 6 steps, top 150%.
            Case dblMax <= 120
                ' The possible steps are 20, 25, 50 or 100 percent. A span of at most 120 with
                ' step 20 gives at most six positive steps.
                dblDy = 20
            Case dblMax <= 150
                dblDy = 25
            Case dblMax <= 400
                dblDy = 50
            Case Else
                dblDy = 100
        End Select
        ' Assigning a Double to Integer rounds to nearest, not down, so the check below only fixes
        ' the round-down case. Example: 130 / 25 = 5.2 gives 5, and 125 < 130 bumps it to 6; 140 /
        ' 25 = 5.6 already gives 6.
        Dim intNP As Integer = dblMaxRight / dblDy
        If intNP * dblDy < dblMaxRight Then
            intNP = intNP + 1
        End If
        ' dblMaxYP is the top of the scale: a whole number of steps at or above MaxPlusY.
        Dim dblMaxYP As Double = intNP * dblDy

        ' Without a negative band the bottom of the plot is 0%.
        Dim dblMaxYM As Double = 0
        Dim intNM As Integer = 0
        '原点高さを計算
        If mfsngGetY(rectData, dblMaxYP, dblMaxYM, -dblMaxMinus) > prect.Top + prect.Height Then
            ' The test maps the deepest negative value onto the scale without a negative band and
            ' compares it with the outer panel bottom, not the plot bottom. Example: plot height
            ' 264, top 150% and a strip of 28 put -p at 1.76p below the plot, so MaxMinusY 10
            ' stays in the label strip with no band while 20 gets one.
            intNM = dblMaxMinus / dblDy
            If intNM * dblDy < dblMaxMinus Then
                intNM = intNM + 1
            End If
            ' The negative band is sized in whole steps like the positive one, so the scale runs
            ' from -dblMaxYM to dblMaxYP.
            dblMaxYM = intNM * dblDy
        End If

        ' The axis is drawn twice. The first pass draws gridlines under the data, and the second
        ' pass (no gridlines) redraws the labels over the data so bars cannot hide them.
        msubDrawAxisKakutuki(g, intNP, intNM, dblDy, rectData, dblMaxYP, dblMaxYM, True)
        msubDrawDataKakutuki(g, obj年度別実績, rectData, dblMaxYP, dblMaxYM)
        msubDrawAxisKakutuki(g, intNP, intNM, dblDy, rectData, dblMaxYP, dblMaxYM, False)

    End Sub


    ''' <summary>
    ''' Draws the percentage labels on the left and, when pblnYokokei is True, the horizontal
    ''' gridlines. It also draws the 13 column captions below the zero line.
    ''' </summary>
    Private Sub msubDrawAxisKakutuki(ByVal g As System.Drawing.Graphics, _
                                     ByVal pintNP As Integer, _
                                     ByVal pintNM As Integer, _
                                     ByVal pdblDy As Double, _
                                     ByVal prect As System.Drawing.Rectangle, _
                                     ByVal pdblMaxYP As Double, _
                                     ByVal pdblMaxYM As Double, _
                                     ByVal pblnYokokei As Boolean)
        Dim fnt As Font
        fnt = New Font("MS UI Gothic", 10)

        ' intIdx 0 is the zero line and pintNP is the top of the scale.
        For intIdx As Integer = 0 To pintNP
            '縦軸文字列
            Dim strBuf As String = Format(intIdx * pdblDy, "0") & "%"
            Dim sngSX As Single = gfGetRectTextX(g, strBuf, fnt, New StringFormat(StringFormatFlags.NoWrap))
            ' Labels are right-aligned half a text height left of the plot and raised by four
            ' tenths of a text height so they sit on their line.
            Dim sngSY As Single = gfGetRectTextY(g, strBuf, fnt, New StringFormat(StringFormatFlags.NoWrap))
            '縦軸
            g.DrawString(strBuf, _
                         fnt, _
                         New SolidBrush(Color.Black), _
                         prect.Left - sngSX - CInt(sngSY / 2), mfsngGetY(prect, pdblMaxYP, pdblMaxYM, pdblDy * intIdx) - CInt(sngSY / 10 * 4))
            '横罫線
            If pblnYokokei Then
                Dim sngPenW As Single
                ' The top line and the zero line are drawn heavier (0.5) than the inner lines
                ' (0.2).
                If (intIdx = 0 Or intIdx = pintNP) Then
                    sngPenW = 0.5F
                Else
                    sngPenW = 0.2F
                End If
                g.DrawLine(New Pen(Color.Black, _
                                   sngPenW), _
                                   CSng(prect.Left), _
                                   mfsngGetY(prect, pdblMaxYP, pdblMaxYM, pdblDy * intIdx), _
                                   CSng(prect.Left + prect.Width), _
                                   mfsngGetY(prect, pdblMaxYP, pdblMaxYM, pdblDy * intIdx))
            End If
        Next
        ' The negative loop starts at 1 because the zero label and line were drawn by the loop
        ' above.
        If pintNM <> 0 Then

            For intIdx As Integer = 1 To pintNM
                '縦軸文字列
                Dim strBuf As String = Format(-intIdx * pdblDy, "0") & "% "
                Dim sngSX As Single = gfGetRectTextX(g, strBuf, fnt, New StringFormat(StringFormatFlags.NoWrap))
                Dim sngSY As Single = gfGetRectTextY(g, strBuf, fnt, New StringFormat(StringFormatFlags.NoWrap))
                '縦軸
                g.DrawString(strBuf, _
                             fnt, _
                             New SolidBrush(Color.Black), _
                             prect.Left - sngSX - CInt(sngSY / 2), mfsngGetY(prect, pdblMaxYP, pdblMaxYM, -(pdblDy * intIdx)) - CInt(sngSY / 10 * 4))
                '横罫線
                If pblnYokokei Then
                    Dim sngPenW As Single
                    ' In the negative band only the bottom line is heavier. The zero line was
                    ' already drawn by the positive loop.
                    If (intIdx = pintNM) Then
                        sngPenW = 0.5F
                    Else
                        sngPenW = 0.2F
                    End If
                    g.DrawLine(New Pen(Color.Black, _
                                       sngPenW), _
                                       CSng(prect.Left), _
                                       mfsngGetY(prect, pdblMaxYP, pdblMaxYM, -(pdblDy * intIdx)), _
                                       CSng(prect.Left + prect.Width), _
                                       mfsngGetY(prect, pdblMaxYP, pdblMaxYM, -(pdblDy * intIdx)))
                End If
            Next
        End If

        ' The width is split into 14 slots: slot 0 holds the target, slot 1 is left as a gap, and
        ' slots 2 to 13 hold the twelve months.
        Dim sngW As Single = prect.Width / 14
        ' The closing month is read again here to label the month columns.
        Dim obj決算月データ As New cls決算月データ
        obj決算月データ.ReadXml()

        Dim intMonth As Integer = CInt(obj決算月データ.Rows(0).Item("決算月").ToString)
        For intIdx As Integer = 0 To 12
            '描画位置
            Dim sngW1 As Single
            Dim strMonth As String
            If intIdx = 0 Then
                '目標期首月
                sngW1 = prect.Left
                strMonth = "目標"
            Else
                ' Month columns skip slot 1, so intIdx 1 starts at slot 2 and intIdx 12 at slot
                ' 13. Example: width 477 gives slots about 34 wide, so intIdx 1 starts 68 from the
                ' left.
                sngW1 = prect.Left + (intIdx + 1) * sngW
                ' Months run from the month after the closing month. Example: closing month 8
                ' gives 9, 10, 11, 12, 1, ..., 8. intBuf never exceeds 24, so one subtraction of
                ' 12 is enough.
                Dim intBuf As Integer = intMonth + intIdx
                If intBuf <= 12 Then
                    strMonth = intBuf.ToString & "月"
                Else
                    Dim intMM As Integer = intBuf - 12
                    strMonth = intMM.ToString & "月"
                End If
            End If
            '描画文字の大きさ取得
            Dim sngSX As Single = gfGetRectTextX(g, strMonth, fnt, New StringFormat(StringFormatFlags.NoWrap))
            ' Each caption is centred in its slot, half a text height below the zero line, which
            ' is the plot bottom when there is no negative band.
            Dim sngSY As Single = gfGetRectTextY(g, strMonth, fnt, New StringFormat(StringFormatFlags.NoWrap))
            '縦軸
            g.DrawString(strMonth, _
                         fnt, _
                         New SolidBrush(Color.Black), _
                         sngW1 + sngW / 2 - sngSX / 2, mfsngGetY(prect, pdblMaxYP, pdblMaxYM, 0) + sngSY / 2)

        Next
    End Sub


    ''' <summary>
    ''' Draws one panel comparing target, actual and prior year. Its layout and scale rules match
    ''' the monthly panel, with cls比較実績 supplying the data.
    ''' </summary>
    Private Sub msubMakeGraphZennenHikaku(ByVal g As System.Drawing.Graphics, ByVal prect As System.Drawing.Rectangle, ByVal pstrType As String, ByVal pstr部門コード As String)
        Dim dte対象 As System.DateTime
        Dim obj比較実績 As cls比較実績

        dte対象 = DateSerial(CInt(cboYY.SelectedValue.ToString), CInt(cboMM.SelectedValue.ToString), 1)
        ' pstrType is passed through, so the same class serves both the single-month and the
        ' cumulative panel.
        obj比較実績 = New cls比較実績(pstr部門コード, pstrType, lblNendo.Text, mdteFrom, dte対象)

        Dim fnt As Font
        fnt = New Font("MS UI Gothic", 10)
        Dim strSpan As String = "10000%%"
        Dim sngSX As Single = gfGetRectTextX(g, strSpan, fnt, New StringFormat(StringFormatFlags.NoWrap))
        Dim sngSY As Single = gfGetRectTextY(g, strSpan, fnt, New StringFormat(StringFormatFlags.NoWrap))
        Dim intSX As Integer = sngSX
        Dim intSY As Integer = sngSY * 2
        Dim rectData As System.Drawing.Rectangle
        rectData = New Rectangle(intSX + prect.Left, intSY + prect.Top, prect.Width - intSX * 1.5, prect.Height - intSY * 2)
        '網掛け
        g.DrawRectangle(New Pen(Color.Black, 0.5), rectData)


        ' The longer title uses a smaller font than the monthly panel.
        fnt = New Font("MS UI Gothic", 9)
        Dim strTitle As String = pstrType & " 目標・実績 前年比較"
        sngSX = gfGetRectTextX(g, strTitle, fnt, New StringFormat(StringFormatFlags.NoWrap))
        sngSY = gfGetRectTextY(g, strTitle, fnt, New StringFormat(StringFormatFlags.NoWrap))
        '見出し
        g.DrawString(strTitle, _
                     fnt, _
                     New SolidBrush(Color.Black), _
                     CInt(prect.Left + prect.Width / 2 - sngSX / 2), _
                     CInt(prect.Top + (sngSY * 0.5)))

        Dim dblMaxRight As Double = obj比較実績.MaxPlusY
        Dim dblMaxMinus As Double = obj比較実績.MaxMinusY
        Dim dblMax As Double = (dblMaxRight + dblMaxMinus)
        Dim dblDy As Double

        '１５分割
        '3% 5% 10% 20% 25% 40% 50% 60% 75% 80% 100% 125% 150% 200% 250% 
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
        Dim intNP As Integer = dblMaxRight / dblDy
        If intNP * dblDy < dblMaxRight Then
            intNP = intNP + 1
        End If
        Dim dblMaxYP As Double = intNP * dblDy

        Dim dblMaxYM As Double = 0
        Dim intNM As Integer = 0
        '原点高さを計算
        If mfsngGetY(rectData, dblMaxYP, dblMaxYM, -dblMaxMinus) > prect.Top + prect.Height Then
            ' Same negative-band rule as the monthly panel.
            intNM = dblMaxMinus / dblDy
            If intNM * dblDy < dblMaxMinus Then
                intNM = intNM + 1
            End If
            dblMaxYM = intNM * dblDy
        End If

        ' Same two-pass order as the monthly chart: gridlines under the data, labels over it.
        msubDrawAxisZennenHikaku(g, pstrType, intNP, intNM, dblDy, rectData, dblMaxYP, dblMaxYM, True)
        msubDrawDataZennenHikaku(g, obj比較実績, rectData, dblMaxYP, dblMaxYM)
        msubDrawAxisZennenHikaku(g, pstrType, intNP, intNM, dblDy, rectData, dblMaxYP, dblMaxYM, False)
    End Sub


    Private Sub msubDrawAxisZennenHikaku(ByVal g As System.Drawing.Graphics, _
                                     ByVal pstrType As String, _
                                     ByVal pintNP As Integer, _
                                     ByVal pintNM As Integer, _
                                     ByVal pdblDy As Double, _
                                     ByVal prect As System.Drawing.Rectangle, _
                                     ByVal pdblMaxYP As Double, _
                                     ByVal pdblMaxYM As Double, _
                                     ByVal pblnYokokei As Boolean)
        Dim fnt As Font
        ' Labels here use the 9-point font rather than the monthly panel's 10.
        fnt = New Font("MS UI Gothic", 9)

        For intIdx As Integer = 0 To pintNP
            '縦軸文字列
            Dim strBuf As String = Format(intIdx * pdblDy, "0") & "%"
            Dim sngSX As Single = gfGetRectTextX(g, strBuf, fnt, New StringFormat(StringFormatFlags.NoWrap))
            Dim sngSY As Single = gfGetRectTextY(g, strBuf, fnt, New StringFormat(StringFormatFlags.NoWrap))
            '縦軸
            g.DrawString(strBuf, _
                         fnt, _
                         New SolidBrush(Color.Black), _
                         prect.Left - sngSX - CInt(sngSY / 2), mfsngGetY(prect, pdblMaxYP, pdblMaxYM, pdblDy * intIdx) - CInt(sngSY / 10 * 4))
            '横罫線
            If pblnYokokei Then
                Dim sngPenW As Single
                If (intIdx = 0 Or intIdx = pintNP) Then
                    sngPenW = 0.5F
                Else
                    sngPenW = 0.2F
                End If
                g.DrawLine(New Pen(Color.Black, _
                                   sngPenW), _
                                   CSng(prect.Left), _
                                   mfsngGetY(prect, pdblMaxYP, pdblMaxYM, pdblDy * intIdx), _
                                   CSng(prect.Left + prect.Width), _
                                   mfsngGetY(prect, pdblMaxYP, pdblMaxYM, pdblDy * intIdx))
            End If
        Next
        If pintNM <> 0 Then

            For intIdx As Integer = 1 To pintNM
                '縦軸文字列
                Dim strBuf As String = Format(-intIdx * pdblDy, "0") & "% "
                Dim sngSX As Single = gfGetRectTextX(g, strBuf, fnt, New StringFormat(StringFormatFlags.NoWrap))
                Dim sngSY As Single = gfGetRectTextY(g, strBuf, fnt, New StringFormat(StringFormatFlags.NoWrap))
                '縦軸
                g.DrawString(strBuf, _
                             fnt, _
                             New SolidBrush(Color.Black), _
                             prect.Left - sngSX - CInt(sngSY / 2), mfsngGetY(prect, pdblMaxYP, pdblMaxYM, -(pdblDy * intIdx)) - CInt(sngSY / 10 * 4))
                '横罫線
                If pblnYokokei Then
                    Dim sngPenW As Single
                    If (intIdx = pintNM) Then
                        sngPenW = 0.5F
                    Else
                        sngPenW = 0.2F
                    End If
                    g.DrawLine(New Pen(Color.Black, _
                                       sngPenW), _
                                       CSng(prect.Left), _
                                       mfsngGetY(prect, pdblMaxYP, pdblMaxYM, -(pdblDy * intIdx)), _
                                       CSng(prect.Left + prect.Width), _
                                       mfsngGetY(prect, pdblMaxYP, pdblMaxYM, -(pdblDy * intIdx)))
                End If
            Next
        End If

        ' Six slots make three pairs. Each label is centred at slot 1, 3 or 5, the middle of its
        ' third.
        Dim sngW As Single = prect.Width / 6
        ' Three captions, in bar order: target, actual and prior year.
        Dim strMonth(2) As String
        Dim dte対象年月 As DateTime
        ' Built from the chosen calendar year and month, the same date the data class received.
        dte対象年月 = DateSerial(CInt(cboYY.SelectedValue.ToString), CInt(cboMM.SelectedValue.ToString), 1)
        ' "当月" captions name the single month; any other type gets the cumulative captions.
        If pstrType = "当月" Then
            strMonth(0) = "目標"
            strMonth(1) = dte対象年月.Year.ToString & "年" & dte対象年月.Month.ToString & "月"
            strMonth(2) = "前年"
        Else
            strMonth(0) = "目標"
            strMonth(1) = dte対象年月.Month.ToString & "月まで累計"
            strMonth(2) = "前年累計"
        End If

        ' Example: plot width 243 gives slots 40.5 wide. Bar 0 starts at 20.25 and its caption
        ' centres at 40.5; bar 1 centres at 121.5 and bar 2 at 202.5.
        For intIdx As Integer = 0 To 2
            '描画位置
            Dim sngW1 As Single = prect.Left + sngW / 2 + (2 * sngW * intIdx)
            '描画文字の大きさ取得
            Dim sngSX As Single = gfGetRectTextX(g, strMonth(intIdx), fnt, New StringFormat(StringFormatFlags.NoWrap))
            Dim sngSY As Single = gfGetRectTextY(g, strMonth(intIdx), fnt, New StringFormat(StringFormatFlags.NoWrap))
            '縦軸
            g.DrawString(strMonth(intIdx), _
                         fnt, _
                         New SolidBrush(Color.Black), _
                         sngW1 + sngW / 2 - sngSX / 2, mfsngGetY(prect, pdblMaxYP, pdblMaxYM, 0) + sngSY / 2)

        Next
    End Sub

    '科目の凡例（表示色と科目名称）を用紙の右端に描画し、その幅を返す
    Private Function mfsngDrawSample(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal g As System.Drawing.Graphics) As Single
        ' Draws the subject legend at the right margin and returns its width for PrintPage to
        ' reserve.
        Dim fnt As Font = New Font("MS UI Gothic", 9)
        ' The width of "売上高" doubles as the colour swatch width.
        Dim sngColorX As Single = gfGetRectTextX(g, "売上高", fnt, New StringFormat(StringFormatFlags.NoWrap))
        Dim sngSY As Single = gfGetRectTextY(g, "売上高", fnt, New StringFormat(StringFormatFlags.NoWrap))
        Dim sngTextW As Single = 0
        Dim intIdx As Integer

        '※ intIdx = 1  ⇒  売上高以降のコスト項目（売上高情報は除く）
        For intIdx = 1 To mobj科目マスタ.Rows.Count - 1
            ' Finds the widest subject name from row 1 on, since row 0 is left out of the legend.
            sngTextW = Math.Max(sngTextW, gfGetRectTextX(g, mobj科目マスタ.Rows(intIdx).Item("科目名称").ToString, fnt, New StringFormat(StringFormatFlags.NoWrap)))
        Next
        ' The total is the swatch, half a swatch of gap, then the widest name; PrintPage subtracts
        ' this from the chart width.
        Dim sngWidth As Single = sngColorX * 1.5 + sngTextW
        ' Right-aligned, so the legend ends at the right margin.
        Dim sngLeft As Single = e.MarginBounds.Right - sngWidth

        For intIdx = 1 To mobj科目マスタ.Rows.Count - 1
            ' Rows sit 2.5 text heights apart, and because intIdx starts at 1 the first row is
            ' already 2.5 heights below the margin top. Example: text height 12 puts rows at +30,
            ' +60 and +90.
            Dim sngTop As Single = e.MarginBounds.Top + sngSY * 2.5 * intIdx
            Dim sngH As Single = sngSY * 1.5
            ' 表示色 is read as an ARGB integer, as msubDrawBar also does for its blocks.
            g.FillRectangle(New SolidBrush(Color.FromArgb(mobj科目マスタ.Rows(intIdx).Item("表示色"))), sngLeft, sngTop, sngColorX, sngH)
            g.DrawRectangle(New Pen(Color.Black, 0.5), sngLeft, sngTop, sngColorX, sngH)
            ' The name starts after the half-swatch gap, a quarter text height below the swatch
            ' top.
            g.DrawString(mobj科目マスタ.Rows(intIdx).Item("科目名称").ToString, fnt, Brushes.Black, sngLeft + sngColorX * 1.5, sngTop + sngSY * 0.25)
        Next

        Return sngWidth
    End Function

    '今期・前期 月別：目標（列0）と各月（列1～12）の棒を、msubDrawAxisKakutukiの14区画に描画
    Private Sub msubDrawDataKakutuki(ByVal g As System.Drawing.Graphics, _
                                     ByVal obj年度別実績 As cls年度別実績, _
                                     ByVal prect As System.Drawing.Rectangle, _
                                     ByVal pdblMaxYP As Double, _
                                     ByVal pdblMaxYM As Double)
        ' The slot width must match msubDrawAxisKakutuki so that each bar sits above its caption.
        Dim sngW As Single = prect.Width / 14
        For intIdx As Integer = 0 To 12
            Dim sngW1 As Single
            If intIdx = 0 Then
                sngW1 = prect.Left
            Else
                sngW1 = prect.Left + (intIdx + 1) * sngW
            End If
            ' The indexed value is the column's sales figure, the base that turns amounts into
            ' percentages. The "+" and "-" tables are stacked up and down from zero.
            msubDrawBar(g, sngW1, sngW, obj年度別実績(intIdx), obj年度別実績.DataForGraph(intIdx, "+"), obj年度別実績.DataForGraph(intIdx, "-"), prect, pdblMaxYP, pdblMaxYM)
        Next
    End Sub

    '当月・期累計：目標（列0）・実績（列1）・前年（列2）の棒を、msubDrawAxisZennenHikakuの見出しの位置に描画
    Private Sub msubDrawDataZennenHikaku(ByVal g As System.Drawing.Graphics, _
                                         ByVal obj比較実績 As cls比較実績, _
                                         ByVal prect As System.Drawing.Rectangle, _
                                         ByVal pdblMaxYP As Double, _
                                         ByVal pdblMaxYM As Double)
        ' Six slots as in msubDrawAxisZennenHikaku. Each bar is one slot wide and starts half a
        ' slot into its third.
        Dim sngW As Single = prect.Width / 6
        For intIdx As Integer = 0 To 2
            Dim sngW1 As Single = prect.Left + sngW / 2 + (2 * sngW * intIdx)
            msubDrawBar(g, sngW1, sngW, obj比較実績(intIdx), obj比較実績.DataForGraph(intIdx, "+"), obj比較実績.DataForGraph(intIdx, "-"), prect, pdblMaxYP, pdblMaxYM)
        Next
    End Sub

    '売上高に対する各科目の割合を、0%から上（プラス項目）と下（マイナス項目）へ積み上げて描画
    Private Sub msubDrawBar(ByVal g As System.Drawing.Graphics, _
                            ByVal psngLeft As Single, ByVal psngWidth As Single, _
                            ByVal pintUriage As Integer, _
                            ByVal ptblPlus As DataTable, ByVal ptblMinus As DataTable, _
                            ByVal prect As System.Drawing.Rectangle, _
                            ByVal pdblMaxYP As Double, _
                            ByVal pdblMaxYM As Double)
        '売上高の無い列は描画しない
        If pintUriage <= 0 Then
            ' A column with zero or negative sales has no base for the percentages, so it stays
            ' empty.
            Exit Sub
        End If
        ' The plus table is drawn first, then the minus table, each with its own running total.
        For Each tbl As DataTable In New DataTable() {ptblPlus, ptblMinus}
            Dim intSum As Integer = 0
            For Each row As DataRow In tbl.Rows
                ' intSumT is the running total including this row, and the block spans from the
                ' previous total to it.
                Dim intSumT As Integer = intSum + CInt(row.Item("金額"))
                Dim sngY1 As Single, sngY2 As Single
                If tbl Is ptblPlus Then
                    ' Example: sales 1000 with plus rows of 300 and 200 give blocks from 0 to 30%
                    ' and from 30 to 50%.
                    sngY1 = mfsngGetY(prect, pdblMaxYP, pdblMaxYM, intSumT * 100 / pintUriage)
                    sngY2 = mfsngGetY(prect, pdblMaxYP, pdblMaxYM, intSum * 100 / pintUriage)
                Else
                    ' Minus blocks grow downward. A first minus row of 100 against sales of 1000
                    ' runs from 0% to -10%.
                    sngY1 = mfsngGetY(prect, pdblMaxYP, pdblMaxYM, -intSum * 100 / pintUriage)
                    sngY2 = mfsngGetY(prect, pdblMaxYP, pdblMaxYM, -intSumT * 100 / pintUriage)
                End If
                ' Higher percentages map to smaller y, so sngY2 - sngY1 is the block height
                ' whenever the amount is not negative.
                g.FillRectangle(New SolidBrush(Color.FromArgb(row.Item("表示色"))), psngLeft, sngY1, psngWidth, sngY2 - sngY1)
                g.DrawRectangle(New Pen(Color.Black, 0.5), psngLeft, sngY1, psngWidth, sngY2 - sngY1)
                ' The next block starts where this one ended.
                intSum = intSumT
            Next
        Next
    End Sub

    ''' <summary>
    ''' Maps a percentage onto the plot: pdblMaxYP sits at the top edge and -pdblMaxYM at the bottom
    ''' edge. Example: Top 100, Height 200, MaxYP 100, MaxYM 0, percent 50 gives 200 - 200 / 100 *
    ''' 50 + 100 = 200, halfway down.
    ''' </summary>
    Private Function mfsngGetY(ByVal prect As System.Drawing.Rectangle, ByVal pdblMaxYP As Double, ByVal pdblMaxYM As Double, ByVal pdblPercent As Double) As Single
        ' Values outside -pdblMaxYM to pdblMaxYP are not clipped and land outside prect.
        Return CSng(prect.Height - prect.Height / (pdblMaxYP + pdblMaxYM) * (pdblPercent + pdblMaxYM)) + prect.Top

    End Function
End Class
