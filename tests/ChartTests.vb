Imports System.Drawing.Printing

''' <summary>
''' Each fact seeds figures through the inherited save helpers, opens a chart form from the main
''' menu, and checks drawn pixels, private scale fields or the recorded messages.
''' </summary>
Public Class ChartTests
    Inherits ProgramTest

    ''' <summary>
    ''' IndexOf gives -1 for text that is not listed, which clears the selection instead of
    ''' throwing. DoEvents lets the form's selection handlers finish before the caller reads the
    ''' result.
    ''' </summary>
    Private Shared Sub SelectItem(ByVal cbo As ComboBox, ByVal strItem As String)
        cbo.SelectedIndex = cbo.Items.IndexOf(strItem)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' April 2025 is the month that every monthly chart fact saves its actual figures under.
    ''' </summary>
    Private Function OpenTsukibetsu() As frmGraphTsukibetsu
        Dim frm As frmMain = StartProgram()
        Dim frmGraph As frmGraphTsukibetsu = OpenChild(Of frmGraphTsukibetsu)(frm, frm.月別収益性分析ToolStripMenuItem)
        SelectItem(frmGraph.cboYY, "2025")
        SelectItem(frmGraph.cboMM, "04")
        Return frmGraph
    End Function

    ''' <summary>
    ''' Decodes the form's private image buffer. Each call builds a new Bitmap, so the two pixel
    ''' reads in the negative-amount fact decode the buffer twice.
    ''' </summary>
    Private Shared Function Chart(ByVal frm As frmGraphTsukibetsu) As Bitmap
        Return New Bitmap(New MemoryStream(CType(Field(frm, "mbytBuffer"), Byte())))
    End Function

    ''' <summary>
    ''' Departments 01 and 02 have sales of 600 and 400 against the 999 total of 1000, so the red
    ''' share is expected to be near 600 / 1000 = 0.6 of the bar width.
    ''' </summary>
    <Fact>
    Public Sub MonthlyChartGivesEachDepartmentItsShareOfTheWidthInItsColours()
        SaveMasters()
        SaveJisseki("2025/04", "01,00,600", "01,10,300", "01,20,200", "01,99,100",
                    "02,00,400", "02,20,200", "02,30,100", "02,99,100",
                    "999,00,1000", "999,10,300", "999,20,400", "999,30,100", "999,99,200")
        Dim frm As frmGraphTsukibetsu = OpenTsukibetsu()
        Dim bmp As Bitmap = Chart(frm)

        ' Percent 0 and 100 give the two plot edges, and 5 percent is a row just above the zero
        ' line.
        Dim intLeft As Integer = CallPrivate(frm, "mfintGetX", 0.0), intRight As Integer = CallPrivate(frm, "mfintGetX", 100.0)
        Dim intY As Integer = CallPrivate(frm, "mfintGetY", 5.0)
        Dim intRed As Integer = 0, intBlue As Integer = 0
        ' Two pixels are left out at each edge so that border lines are not counted.
        For intX As Integer = intLeft + 2 To intRight - 2
            If bmp.GetPixel(intX, intY).ToArgb = Color.Red.ToArgb Then intRed += 1
            If bmp.GetPixel(intX, intY).ToArgb = Color.Blue.ToArgb Then intBlue += 1
        Next
        Assert.InRange(intRed / (intRed + intBlue), 0.58, 0.62)
        ' Together the two colours must fill almost the whole width, with up to 8 pixels allowed
        ' for borders and rounding.
        Assert.InRange(intRed + intBlue, intRight - intLeft - 8, intRight - intLeft)
        Assert.Equal(Color.White.ToArgb, bmp.GetPixel(2, 2).ToArgb)
        ' In every department, the item amounts other than 99 stay below sales: 500 of 600, 300 of
        ' 400 and 800 of 1000. The scale therefore stays at its 100 floor and has no part below
        ' zero.
        Assert.Equal(100.0, Field(frm, "mdblMaxYP"))
        Assert.Equal(0.0, Field(frm, "mdblMaxYM"))
    End Sub

    <Fact>
    Public Sub NegativeAmountGivesAScalePartBelowZero()
        SaveMasters()
        ' Item 30 of department 01 is negative, while the 999 row carries only sales and no items.
        SaveJisseki("2025/04", "01,00,600", "01,10,500", "01,30,-60", "01,99,160", "999,00,600")
        Dim frm As frmGraphTsukibetsu = OpenTsukibetsu()

        Assert.Equal(100.0, Field(frm, "mdblMaxYP"))
        Assert.Equal(20.0, Field(frm, "mdblMaxYM"))
        ' Halfway across the width, the point just below zero must be lime and the point just
        ' above must be red.
        Dim intX As Integer = CallPrivate(frm, "mfintGetX", 50.0)
        Assert.Equal(Color.Lime.ToArgb, Chart(frm).GetPixel(intX, CallPrivate(frm, "mfintGetY", -5.0)).ToArgb)
        Assert.Equal(Color.Red.ToArgb, Chart(frm).GetPixel(intX, CallPrivate(frm, "mfintGetY", 5.0)).ToArgb)
    End Sub

    ''' <summary>
    ''' With closing month 3 and the 期首 pattern, May 2025 is past the closing month and so first
    ''' gives 2026, and 期首 then takes one year off, giving 2025. Budget covers April to June, but
    ''' actual sales cover only April and May, so June has a budget and no sales.
    ''' </summary>
    Private Sub SaveYearOfFigures()
        SaveMasters()
        SaveKessan("03", "期首")
        For Each strMonth As String In {"2025/04", "2025/05", "2025/06"}
            SaveYosan("2025", strMonth, "01,00,600", "01,10,300", "01,20,200", "01,99,100")
        Next
        For Each strMonth As String In {"2025/04", "2025/05"}
            SaveJisseki(strMonth, "01,00,500", "01,10,300", "01,20,100", "01,99,100",
                        "999,00,500", "999,10,300", "999,20,100", "999,99,100")
        Next
    End Sub

    Private Function OpenNendo() As frmGraphNendo
        Dim frm As frmMain = StartProgram()
        Return OpenChild(Of frmGraphNendo)(frm, frm.部門別収益性分析ToolStripMenuItem)
    End Function

    ''' <summary>
    ''' Ticks the first two entries of the department list.
    ''' </summary>
    Private Shared Sub ChooseMayAndTwoDepartments(ByVal frm As frmGraphNendo)
        SelectItem(frm.cboYY, "2025")
        SelectItem(frm.cboMM, "05")
        frm.chklistboxBumon.SetItemChecked(0, True)
        frm.chklistboxBumon.SetItemChecked(1, True)
    End Sub

    <Fact>
    Public Sub YearlyChartDrawsOnePagePerTickedDepartmentWithTheBarsInAccountColours()
        SaveYearOfFigures()
        Dim frm As frmGraphNendo = OpenNendo()
        ChooseMayAndTwoDepartments(frm)
        Assert.Equal("2025", frm.lblNendo.Text)

        ' The preview controller keeps each printed page as an image, so nothing reaches a printer
        ' and the pages can be counted and sampled.
        Dim objController As New PreviewPrintController
        frm.PrintDocument1.PrintController = objController
        frm.PrintDocument1.Print()
        Dim pages() As PreviewPageInfo = objController.GetPreviewPageInfo()
        ' Two ticked departments must give exactly two pages.
        Assert.Equal(2, pages.Length)
        Dim bmp As New Bitmap(pages(1).Image)
        For Each objColor As Color In {Color.Red, Color.Blue, Color.Yellow}
            Dim intCount As Integer = 0
            ' Every second pixel on both axes is sampled, which is a quarter of the page, so 1000
            ' hits of a colour are far more than any legend swatch can give.
            For intX As Integer = 0 To bmp.Width - 1 Step 2
                For intY As Integer = 0 To bmp.Height - 1 Step 2
                    If bmp.GetPixel(intX, intY).ToArgb = objColor.ToArgb Then intCount += 1
                Next
            Next
            ' far more than the legend box of that colour: the bars
            Assert.InRange(intCount, 1000, Integer.MaxValue)
        Next
    End Sub

    <Fact>
    Public Sub YearlyBarsStandInTheTargetAndMonthSlotsAndNotWhereAMonthHasNoSales()
        SaveYearOfFigures()
        Dim frm As frmGraphNendo = OpenNendo()
        Dim bmp As New Bitmap(1400, 400)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            ' For department 01 from April 2025, column 0 holds the budget sum 3 × 600 = 1800, and
            ' columns 1 and 2 hold the April and May actuals of 500. June's column stays 0. Scales
            ' of 100 and 0 give the whole height to the positive part.
            CallPrivate(frm, "msubDrawDataKakutuki", g, New cls年度別実績("01", "2025", #4/1/2025#, #3/1/2026#),
                        New Rectangle(0, 0, 1400, 400), 100.0, 0.0)
        End Using
        ' 14 slots of 100: 目標, gap, April, May, June (budget only), ...
        Dim slots As Integer() = (From intSlot In Enumerable.Range(0, 5) Select bmp.GetPixel(intSlot * 100 + 50, 380).ToArgb).ToArray()
        Assert.Equal({Color.Red.ToArgb, Color.White.ToArgb, Color.Red.ToArgb, Color.Red.ToArgb, Color.White.ToArgb}, slots)
        Assert.Equal(Color.Yellow.ToArgb, bmp.GetPixel(50, 20).ToArgb)
    End Sub

    <Fact>
    Public Sub ChartScreensOpenWithTheSavedYearsRefusePrintingInTheTrialAndClose()
        SaveYearOfFigures()
        ' A 2024 actual row adds a second year, so both chart forms list a blank entry followed by
        ' 2024 and 2025.
        SaveJisseki("2024/04", "01,00,500")
        Dim frmTsukibetsu As frmGraphTsukibetsu = OpenTsukibetsu()
        Assert.Equal(New Object() {"", "2024", "2025"}, frmTsukibetsu.cboYY.Items.Cast(Of Object).ToArray())
        Assert.Same(frmTsukibetsu.MdiParent, Application.OpenForms.OfType(Of frmMain).Single())
        frmTsukibetsu.btnPrint.PerformClick()
        frmTsukibetsu.btnClose.PerformClick()
        Assert.True(frmTsukibetsu.IsDisposed)

        Dim frmNendo As frmGraphNendo = OpenNendo()
        Assert.Equal(New Object() {"", "2024", "2025"}, frmNendo.cboYY.Items.Cast(Of Object).ToArray())
        ' OpenNendo selects no year, so preview is refused with the message that the year must be
        ' given.
        frmNendo.btnPreview.PerformClick()
        frmNendo.btnPrint.PerformClick()
        frmNendo.btnClose.PerformClick()
        Assert.True(frmNendo.IsDisposed)
        ' Skip(1) leaves out the earliest recorded message. The rest must come in this order:
        ' print refused on the monthly form, missing year on preview, then print refused on the
        ' yearly form.
        Assert.Equal({"トライアル版のため印字処理はできません。", "年は必ず指定してください。", "トライアル版のため印字処理はできません。"},
                     Messages.Skip(1).ToArray())
    End Sub

    <Fact>
    Public Sub TrialPreviewOffersNoPrintButton()
        SaveYearOfFigures()
        Dim frm As frmGraphNendo = OpenNendo()
        ChooseMayAndTwoDepartments(frm)
        Dim blnPrintButton As Boolean? = Nothing
        ' The first control of the preview dialog is cast to a ToolBar, and the visibility of its
        ' first button is captured.
        OnDialog = Sub(frmDialog As Form)
                       blnPrintButton = CType(frmDialog.Controls(0), ToolBar).Buttons(0).Visible
                   End Sub
        frm.btnPreview.PerformClick()
        Assert.Equal(False, blnPrintButton)
        ' Only one message may be recorded during the whole run.
        Assert.Single(Messages)
    End Sub
End Class
