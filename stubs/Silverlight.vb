' A plain stand-in for the parts of the Silverlight runtime that the program calls. Nothing is laid
' out or drawn: each element shows itself as text through ToString.
Imports System.Windows.Controls

Namespace Global.System.Windows
    Public Class RoutedEventArgs
    End Class

    Public Class RoutedPropertyChangedEventArgs(Of T)
        Inherits RoutedEventArgs
    End Class

    Public Class FrameworkElement
        Public Property Name As String
        Public Property Width As Double
        Public Property Height As Double
        Public Property RenderTransform As Media.ScaleTransform
        Public Event Loaded As EventHandler(Of RoutedEventArgs)
        Friend Left, Top As Double
        Friend Names As New Dictionary(Of String, Object)

        Public Function FindName(ByVal name As String) As Object
            ' An unknown name throws KeyNotFoundException here, where Silverlight's FindName
            ' returns null.
            Return Names(name)
        End Function

        Friend Overridable Function Kids() As IEnumerable(Of FrameworkElement)
            Return {}
        End Function

        Friend Sub RaiseLoaded()
            RaiseEvent Loaded(Me, New RoutedEventArgs())
            For Each kid In Kids()
                kid.RaiseLoaded()
            Next
        End Sub

        Public Overrides Function ToString() As String
            ' Elements show as an empty string unless a subclass overrides this; in Silverlight,
            ' ToString gives the type name.
            Return ""
        End Function
    End Class

    Public Class Application
        Public Event Startup As EventHandler
        Private root As FrameworkElement

        Public Property RootVisual As FrameworkElement
            Get
                Return root
            End Get
            Set(ByVal value As FrameworkElement)
                root = value
                value.RaiseLoaded()
            End Set
        End Property

        ' Called by the host, as the plug-in starts the application.
        Public Sub Start()
            RaiseEvent Startup(Me, EventArgs.Empty)
        End Sub

        ' Builds the elements of the embedded XAML named by "/Assembly;component/File.xaml" into component.
        Public Shared Sub LoadComponent(ByVal component As FrameworkElement, ByVal resourceLocator As Uri)
            Using stream = component.GetType().Assembly.GetManifestResourceStream(IO.Path.GetFileName(resourceLocator.OriginalString))
                Build(XElement.Load(stream), component, component)
            End Using
        End Sub

        Private Shared Sub Build(ByVal xaml As XElement, ByVal element As Object, ByVal component As FrameworkElement)
            Dim type As Type = element.GetType()
            ' Attributes that match no event or property are skipped silently, where the
            ' Silverlight XAML parser rejects unknown members.
            For Each attribute In xaml.Attributes()
                Dim ev = type.GetEvent(attribute.Name.LocalName)
                Dim prop = type.GetProperty(attribute.Name.LocalName)
                If ev IsNot Nothing Then
                    ev.AddEventHandler(element, [Delegate].CreateDelegate(ev.EventHandlerType, component, attribute.Value))
                ElseIf prop IsNot Nothing Then
                    prop.SetValue(element, If(prop.PropertyType.IsEnum, [Enum].Parse(prop.PropertyType, attribute.Value), Convert.ChangeType(attribute.Value, prop.PropertyType)))
                End If
            Next
            If element.Name IsNot Nothing Then component.Names(element.Name) = element
            For Each child In xaml.Elements().Where(Function(x) Not x.Name.LocalName.Contains("."))
                Dim kid = Activator.CreateInstance(type.Assembly.GetType("System.Windows.Controls." & child.Name.LocalName))
                Build(child, kid, component)
                If TypeOf element Is Panel Then element.Children.Add(kid) Else element.Content = kid
            Next
        End Sub
    End Class
End Namespace

Namespace Global.System.Windows.Controls
    Public Enum Orientation
        Vertical
        Horizontal
    End Enum

    Public Class SelectionChangedEventArgs
        Inherits RoutedEventArgs
    End Class

    Public Class ContentControl
        Inherits FrameworkElement
        Public Property Content As Object

        Friend Overrides Function Kids() As IEnumerable(Of FrameworkElement)
            Return {Content}.OfType(Of FrameworkElement)()
        End Function

        Public Overrides Function ToString() As String
            Return $"{Content}"
        End Function
    End Class

    Public Class UserControl
        Inherits ContentControl
    End Class

    Public Class ScrollViewer
        Inherits ContentControl
    End Class

    Public Class Button
        Inherits ContentControl
        Public Event Click As EventHandler(Of RoutedEventArgs)

        ' Called by the host, as a user's click.
        Public Sub PerformClick()
            RaiseEvent Click(Me, New RoutedEventArgs())
        End Sub

        Public Overrides Function ToString() As String
            Return $"[{Content}]"
        End Function
    End Class

    Public Class Panel
        Inherits FrameworkElement
        Public ReadOnly Property Children As New List(Of FrameworkElement)

        Friend Overrides Function Kids() As IEnumerable(Of FrameworkElement)
            Return Children
        End Function

        ' A horizontal row shows on one line, anything else one child a line.
        Public Overrides Function ToString() As String
            Dim horizontal = TypeOf Me Is StackPanel AndAlso CType(Me, StackPanel).Orientation = Orientation.Horizontal
            Return String.Join(If(horizontal, "", vbLf), Children)
        End Function
    End Class

    Public Class Grid
        Inherits Panel
    End Class

    Public Class StackPanel
        Inherits Panel
        Public Property Orientation As Orientation
    End Class

    Public Class Canvas
        Inherits Panel

        Public Shared Sub SetLeft(ByVal element As FrameworkElement, ByVal length As Double)
            element.Left = length
        End Sub

        Public Shared Sub SetTop(ByVal element As FrameworkElement, ByVal length As Double)
            element.Top = length
        End Sub
    End Class

    Public Class TextBlock
        Inherits FrameworkElement
        Public Property Text As String

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    Public Class ComboBox
        Inherits FrameworkElement
        Public ReadOnly Property Items As New List(Of Object)
        Public Event SelectionChanged As EventHandler(Of SelectionChangedEventArgs)
        Private index As Integer = -1

        Public Property SelectedIndex As Integer
            Get
                Return index
            End Get
            Set(ByVal value As Integer)
                index = value
                ' SelectionChanged fires on every assignment, even of the current index, while
                ' Silverlight raises it only when the selection changes.
                RaiseEvent SelectionChanged(Me, New SelectionChangedEventArgs())
            End Set
        End Property

        Public Property SelectedItem As Object
            Get
                Return If(index < 0, Nothing, Items(index))
            End Get
            Set(ByVal value As Object)
                SelectedIndex = Items.IndexOf(value)
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return $" Page {SelectedItem} of {Items.Count} "
        End Function
    End Class

    Public Class Slider
        Inherits FrameworkElement
        Public Property Minimum As Double
        Public Property Maximum As Double
        Public Event ValueChanged As EventHandler(Of RoutedPropertyChangedEventArgs(Of Double))
        Private current As Double

        Public Property Value As Double
            Get
                Return current
            End Get
            Set(ByVal value As Double)
                current = Math.Min(Math.Max(value, Minimum), Maximum)
                ' ValueChanged fires on every assignment, even when the clamped value is
                ' unchanged, while Silverlight raises it only on a change.
                RaiseEvent ValueChanged(Me, New RoutedPropertyChangedEventArgs(Of Double)())
            End Set
        End Property
    End Class
End Namespace

Namespace Global.System.Windows.Media
    Public Structure Color
        Public A, R, G, B As Byte
    End Structure

    Public NotInheritable Class Colors
        Public Shared ReadOnly Property Black As New Color With {.A = 255}
    End Class

    Public Class SolidColorBrush
        Public Property Color As Color

        Public Sub New(ByVal color As Color)
            Me.Color = color
        End Sub
    End Class

    Public Class ScaleTransform
        Public Property ScaleX As Double
        Public Property ScaleY As Double
    End Class
End Namespace

Namespace Global.System.Windows.Shapes
    Public Class Rectangle
        Inherits FrameworkElement
        Public Property Fill As Media.SolidColorBrush
        Public Property Stroke As Media.SolidColorBrush

        ' A filled bar shows as "|", an empty one as a space.
        Public Overrides Function ToString() As String
            Return If(Fill Is Nothing, " ", "|")
        End Function
    End Class
End Namespace

Namespace Global.System.Windows.Printing
    Public Class PrintPageEventArgs
        Public Property PageVisual As FrameworkElement
        Public Property HasMorePages As Boolean
    End Class

    ' Stands in for the printer too: each printed sheet is written as text to standard output.
    Public Class PrintDocument
        Public Event PrintPage As EventHandler(Of PrintPageEventArgs)

        Public Sub Print(ByVal documentName As String)
            Dim e As PrintPageEventArgs
            Do
                e = New PrintPageEventArgs()
                ' Pages are requested at once with no print dialog, where Silverlight first shows
                ' the user a print dialog.
                RaiseEvent PrintPage(Me, e)
                Console.WriteLine("--- printed sheet of " & documentName & " ---" & vbLf & e.PageVisual.ToString())
            Loop While e.HasMorePages
        End Sub
    End Class
End Namespace

Namespace Global.System.Net
    Public Class OpenReadCompletedEventArgs
        Public Property Result As IO.Stream
        Public Property [Error] As Exception
    End Class

    ' Reads a relative address from the program's folder, where the plug-in reads it from the site.
    Public Class WebClient
        Public Event OpenReadCompleted As EventHandler(Of OpenReadCompletedEventArgs)

        Public Sub OpenReadAsync(ByVal address As Uri)
            Dim e As New OpenReadCompletedEventArgs()
            Try
                e.Result = IO.File.OpenRead(IO.Path.Combine(AppContext.BaseDirectory, address.OriginalString))
            Catch ex As IO.IOException
                e.Error = ex
            End Try
            ' Completion is raised before OpenReadAsync returns, on the caller's thread, where
            ' WebClient raises it later, once the read finishes.
            RaiseEvent OpenReadCompleted(Me, e)
        End Sub
    End Class
End Namespace
