Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Shapes

' An Avery 5395 sheet: letter size at 96 units an inch, eight 3-3/8" x 2-1/3" labels, two across and four down.
Public Class AveryBadges5395
    Inherits UserControl

    Private sheet As New Canvas()
    Private black As New SolidColorBrush(Colors.Black)

    Public Sub New()
        Width = 816
        Height = 1056
        Content = sheet
    End Sub

    Public Sub GenerateBadges(ByVal badges As List(Of BadgeInfo), ByVal forPrinting As Boolean)
        ' Clearing first keeps a regenerated sheet from piling the new badges on top of the
        ' previous ones.
        sheet.Children.Clear()
        For i As Integer = 0 To badges.Count - 1
            ' The index picks the slot: column i Mod 2 and row i \ 2, so badge 5 lands at x
            ' 66+360=426, y 57+2*239=535.
            Dim x As Double = 66 + (i Mod 2) * 360
            Dim y As Double = 57 + (i \ 2) * 239
            ' The preview marks each label's area; printed labels are cut already.
            If Not forPrinting Then Place(New Rectangle With {.Width = 324, .Height = 224, .Stroke = black}, x, y)

            Dim label As New StackPanel With {.Width = 324}
            label.Children.Add(New TextBlock With {.Text = badges(i).Name})
            Dim bars As New StackPanel With {.Orientation = Orientation.Horizontal}
            ' Each Boolean from the Code 39 encoding becomes one 2-unit bar, with dark ones filled
            ' black and light ones left unfilled as gaps.
            For Each dark As Boolean In New ZXing.OneD.Code39Writer().encode(badges(i).ID)
                bars.Children.Add(New Rectangle With {.Width = 2, .Height = 60, .Fill = If(dark, black, Nothing)})
            Next
            label.Children.Add(bars)
            label.Children.Add(New TextBlock With {.Text = badges(i).ID})
            ' The name, bars and ID stack 12 units in and 24 down from the slot's corner.
            Place(label, x + 12, y + 24)
        Next
    End Sub

    ''' <summary>
    ''' Sets the element's canvas position before adding it to the sheet.
    ''' </summary>
    Private Sub Place(ByVal element As FrameworkElement, ByVal x As Double, ByVal y As Double)
        Canvas.SetLeft(element, x)
        Canvas.SetTop(element, y)
        sheet.Children.Add(element)
    End Sub
End Class
