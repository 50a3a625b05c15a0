' Loads attendee records from a relative XML file asynchronously, turns each element into a
' BadgeInfo, and splits the list into pages of eight that are picked from a combo box. Choosing a
' page regenerates the badges on one shared preview sheet, which sits in a canvas and is scaled by
' the zoom slider. Printing builds a new sheet for each printed page. For print-all, the print
' document raises PrintPage once per page and the handler advances currentPrintPageIndex, so that
' index must be reset to 1 before each run.
Imports System.Net
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Ink
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Xml.Linq
Imports System.Linq
Imports System.Windows.Printing

Partial Public Class MainPage
    Inherits UserControl

    Public Sub New()
        InitializeComponent()
    End Sub

    Private WithEvents pd As New PrintDocument()
    ''' <summary>
    ''' Preview sheet reused for every page selection; printing renders on separate instances, so
    ''' the zoom transform never reaches the printout.
    ''' </summary>
    Private averyBadgesPage As New AveryBadges5395()

    Private badges As New List(Of BadgeInfo)

    ''' <summary>
    ''' Shared between the print buttons and pd_PrintPage; the page index is 1-based, matching the
    ''' combo items.
    ''' </summary>
    Private printAll As Boolean = False
    Private currentPrintPageIndex As Integer = 1


    Private Sub LayoutRoot_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles LayoutRoot.Loaded
        LoadBadges()

    End Sub

    Private Sub LoadBadges()
        'load the xml data, parse it and load into a List(Of BadgeInfo) collection
        Dim wc As New WebClient()
        AddHandler wc.OpenReadCompleted, AddressOf wc_OpenReadCompleted
        wc.OpenReadAsync(New Uri("data/attendees.xml", UriKind.Relative))
    End Sub

    Private Sub wc_OpenReadCompleted(ByVal sender As Object, ByVal e As OpenReadCompletedEventArgs)
        If e.Error Is Nothing Then
            Using stream As System.IO.Stream = e.Result
                'use XElement.Load to load the XML from the stream directly into XElement
                Dim x As XElement = XElement.Load(stream)
                ' Every child element of the root must carry Name and ID attributes, since
                ' GetBadgeInfo reads both without a null check.
                badges = (From el In x.Elements Select GetBadgeInfo(el)).ToList()

                'now determine the number of pages
                Dim pageCount As Integer = badges.Count \ 8
                ' Rounds up so a partial last page counts: 17 badges gives 17 \ 8 = 2, plus 1 for
                ' the remainder, so 3 pages. An empty file gives 0 and the combo stays empty.
                If (badges.Count Mod 8) <> 0 Then pageCount += 1

                If pageCount > 0 Then
                    'fill combo with page numbers
                    For pageIndex As Integer = 0 To pageCount - 1
                        cboPages.Items.Add(pageIndex + 1)
                    Next
                    ' Setting the index raises SelectionChanged, which renders page 1.
                    cboPages.SelectedIndex = 0
                End If
            End Using

        End If
    End Sub

    Private Function GetBadgeInfo(ByVal el As XElement) As BadgeInfo
        Return New BadgeInfo(el.Attribute("Name").Value, el.Attribute("ID").Value)
    End Function

    Private Sub ApplyZoom()
        ' Returns early when the slider is not yet available, because ValueChanged can be raised
        ' while the XAML is still loading.
        If sldZoom Is Nothing Then Return

        Dim zoomValue As Double = sldZoom.Value
        Dim scaleFactor As Double = zoomValue / 100
        Dim zoomWidth As Double = averyBadgesPage.Width * scaleFactor
        Dim zoomHeight As Double = averyBadgesPage.Height * scaleFactor

        ' A RenderTransform does not change layout size, so the canvas is resized to the scaled
        ' sheet size; at 150% a sheet of width W gets a canvas of width 1.5W.
        backgroundCanvas.Width = zoomWidth
        backgroundCanvas.Height = zoomHeight
        Dim scaleTrans As New ScaleTransform
        scaleTrans.ScaleX = scaleFactor
        scaleTrans.ScaleY = scaleFactor
        averyBadgesPage.RenderTransform = scaleTrans

        txtZoom.Text = "Zoom: " & CInt(zoomValue).ToString & "%"
    End Sub

    Private Sub sldZoom_ValueChanged(ByVal sender As Object, ByVal e As RoutedPropertyChangedEventArgs(Of Double))
        ApplyZoom()
    End Sub

    Private Sub btnZoom_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        sldZoom.Value = 100
        ApplyZoom()
    End Sub

    Private Sub cboPages_SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs)
        LoadSelectedPageOfBadges()
    End Sub

    Private Sub LoadSelectedPageOfBadges()
        ' SelectedItem holds the page number added on load; with nothing selected, CInt(Nothing)
        ' is 0 and GetBadgesPage returns an empty list.
        Dim pageNumber As Integer = CInt(cboPages.SelectedItem)
        Dim pageOfBadges As List(Of BadgeInfo) = GetBadgesPage(pageNumber)

        'generates the badges on averyBadgesPage
        averyBadgesPage.GenerateBadges(pageOfBadges, False)

        ' The sheet is added only once, because a UIElement can have just one parent.
        If backgroundCanvas.Children.Count = 0 Then
            backgroundCanvas.Children.Add(averyBadgesPage)
        End If

        ApplyZoom()

    End Sub

    Private Function GetBadgesPage(ByVal pageIndex As Integer) As List(Of BadgeInfo)
        'returns a page of Badges based on 8 items per page
        Dim pageOfBadges As New List(Of BadgeInfo)

        ' Page 2 covers indexes 8 to 15; indexes outside the list are skipped, so the last page
        ' may hold fewer than eight.
        Dim startIdx As Integer = (8 * (pageIndex - 1))
        Dim endIdx As Integer = (8 * (pageIndex - 1)) + 8 - 1

        For i As Integer = startIdx To endIdx
            If i >= 0 AndAlso i < badges.Count Then
                pageOfBadges.Add(badges(i))
            End If
        Next

        Return pageOfBadges
    End Function

    Private Sub btnPrev_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        SetPage(-1)
    End Sub

    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        SetPage(1)
    End Sub

    Private Sub SetPage(ByVal pageStep As Integer)
        Dim currentPage As Integer = CInt(cboPages.SelectedItem)
        ' Relies on the combo items being 1 to Count in order. Changing SelectedItem raises
        ' SelectionChanged, which re-renders the page.
        If pageStep = -1 AndAlso currentPage > 1 Then
            cboPages.SelectedItem = currentPage - 1
        ElseIf pageStep = 1 AndAlso currentPage <> cboPages.Items.Count Then
            cboPages.SelectedItem = currentPage + 1
        End If
    End Sub

    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles pd.PrintPage
        Dim newAveryPage As New AveryBadges5395()

        If Not printAll Then
            'generates a brand new set of badges for the page visual
            newAveryPage.GenerateBadges(GetBadgesPage(CInt(cboPages.SelectedItem)), True)
        Else
            'Print All pages
            Dim pageCount As Integer = cboPages.Items.Count

            ' Exit Do limits the body to one page per event, and HasMorePages makes the print
            ' document raise PrintPage again. With 3 pages, the events print pages 1, 2 and 3, and
            ' HasMorePages is set only after pages 1 and 2.
            Do While currentPrintPageIndex <= pageCount

                newAveryPage.GenerateBadges(GetBadgesPage(currentPrintPageIndex), True)

                If currentPrintPageIndex < pageCount Then
                    e.HasMorePages = True
                End If

                currentPrintPageIndex += 1
                Exit Do
            Loop


        End If


        e.PageVisual = newAveryPage

    End Sub

    Private Sub btnPrintAll_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        printAll = True
        ' Reset so that a repeated print-all starts again at page 1.
        currentPrintPageIndex = 1
        pd.Print("BarcodeBadges")
    End Sub

    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        printAll = False
        pd.Print("BarcodeBadges")
    End Sub

End Class
