Imports SilverlightBarcodeAveryBadgesVB
Imports Xunit

' Each test starts the program as the host does, with the shipped data/attendees.xml.
Public Class BadgeTests
    ''' <summary>
    ''' Held as Object, so FindName, PerformClick, Items and the rest bind late, at run time.
    ''' </summary>
    Private ReadOnly page As Object

    Public Sub New()
        Dim app As New App()
        app.Start()
        page = app.RootVisual
    End Sub

    Private Function Shown() As String
        ' Reads the sheet through the stub ToString overrides, one line per name, bar row or ID.
        Return page.FindName("backgroundCanvas").ToString()
    End Function

    <Fact>
    Public Sub StartListsPagesAndShowsFirstEight()
        Assert.Equal(2, page.FindName("cboPages").Items.Count)
        Assert.Contains("Alice Archer", Shown())
        Assert.Contains("Hana Hill", Shown())
        Assert.DoesNotContain("Ivan Irwin", Shown())
    End Sub

    <Fact>
    Public Sub PagingStaysOnFirstAndLastPage()
        ' Prev on the first page and a second Next on the last both leave the index where it was.
        page.FindName("btnPrev").PerformClick()
        Assert.Equal(0, page.FindName("cboPages").SelectedIndex)
        page.FindName("btnNext").PerformClick()
        page.FindName("btnNext").PerformClick()
        Assert.Equal(1, page.FindName("cboPages").SelectedIndex)
        Assert.Contains("Jo Jensen", Shown())
        Assert.DoesNotContain("Hana Hill", Shown())
        ' Setting the index directly must also redraw the sheet.
        page.FindName("cboPages").SelectedIndex = 0
        Assert.Contains("Alice Archer", Shown())
    End Sub

    <Fact>
    Public Sub ZoomScalesCanvasAndResets()
        page.FindName("sldZoom").Value = 150
        Assert.Equal("Zoom: 150%", CStr(page.FindName("txtZoom").Text))
        ' 150% of the 1056-unit sheet height gives 1584.
        Assert.Equal(1056 * 1.5, CDbl(page.FindName("backgroundCanvas").Height))
        page.FindName("btnZoom").PerformClick()
        Assert.Equal("Zoom: 100%", CStr(page.FindName("txtZoom").Text))
        Assert.Equal(816.0, CDbl(page.FindName("backgroundCanvas").Width))
    End Sub

    <Fact>
    Public Sub PrintsSelectedSheetThenAllSheetsEachTime()
        Dim printer As New IO.StringWriter()
        Console.SetOut(printer)
        page.FindName("cboPages").SelectedIndex = 1
        page.FindName("btnPrint").PerformClick()
        page.FindName("btnPrintAll").PerformClick()
        page.FindName("btnPrintAll").PerformClick()
        ' Splitting on the header and dropping the text before it leaves one piece per sheet,
        ' whose second line is that sheet's first name.
        Dim firstNames = Split(printer.ToString(), "--- printed").Skip(1).Select(Function(sheet) Split(sheet, vbLf)(1))
        ' One sheet comes from the selected second page, then each Print All gives both pages,
        ' starting again from the first.
        Assert.Equal({"Ivan Irwin", "Alice Archer", "Ivan Irwin", "Alice Archer", "Ivan Irwin"}, firstNames)
        ' This page is never set as RootVisual, so its Loaded never fires; the click passes if it
        ' throws nothing.
        Dim notLoaded As Object = New MainPage()
        notLoaded.FindName("btnPrint").PerformClick()
    End Sub

    <Fact>
    Public Sub BarsReadBackAsTheId()
        Dim lines = Split(Shown(), vbLf)
        Dim bars = lines(Array.IndexOf(lines, "Alice Archer") + 1)
        Dim row As New ZXing.Common.BitArray(bars.Length + 20)
        For i = 0 To bars.Length - 1
            ' The first = assigns and the second compares, so a | sets its module dark, with ten
            ' light modules on each side as quiet zone.
            row(i + 10) = bars(i) = "|"c
        Next
        Assert.Equal("1001", New ZXing.OneD.Code39Reader().decodeRow(0, row, Nothing).Text)
    End Sub
End Class
