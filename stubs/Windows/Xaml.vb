' Stand-in for Windows.UI.Xaml and its controls: plain elements that draw nothing. Application is also
' the host: it loads each page's XAML and carries out the commands typed on standard input (README).
Namespace Windows.UI.Xaml

    Public Enum Visibility
        Visible
        Collapsed
    End Enum

    Public Class RoutedEventArgs : End Class

    Public Class UIElement
        Public Property Visibility As Visibility
    End Class

    Public Class FrameworkElement : Inherits UIElement
        ''' <summary>
        ''' Settable here; in Windows Parent is read-only and set by the element tree.
        ''' </summary>
        Public Property Parent As FrameworkElement
        Friend Name As String
        Friend ReadOnly Children As New List(Of FrameworkElement)

        Friend Sub Add(child As FrameworkElement)
            child.Parent = Me
            Children.Add(child)
        End Sub
    End Class

    Public Class Window
        ''' <summary>
        ''' Settable so the host can create it; in Windows the current window is given and this is
        ''' read-only.
        ''' </summary>
        Public Shared Property Current As Window
        Public Property Content As FrameworkElement
        Friend ReadOnly Pane As New SettingsPane

        ''' <summary>
        ''' Empty here; in Windows it shows the window and gives it focus.
        ''' </summary>
        Public Sub Activate()
        End Sub
    End Class

    Public Class Application

        Protected Overridable Sub OnLaunched(args As LaunchActivatedEventArgs)
        End Sub

        ' The host's start: runs the app in the program's folder, as Windows runs a packaged app, then
        ' carries out the typed commands until standard input ends.
        Public Shared Sub Start(createApp As Func(Of Application))
            ' Unlike Windows, which runs a message loop, this reads typed commands until input
            ' ends and prints each error.
            Directory.SetCurrentDirectory(AppContext.BaseDirectory)
            Window.Current = New Window
            createApp().OnLaunched(New LaunchActivatedEventArgs)
            Dim line = Console.ReadLine()
            Do Until line Is Nothing
                Dim words = line.Split(" "c, StringSplitOptions.RemoveEmptyEntries)
                Dim found = If(words.Length > 1, Find(Window.Current.Content, words(1)), Nothing)
                Try
                    Select Case words.FirstOrDefault()
                        Case "show"
                            Show(Window.Current.Content, 0)
                        Case "click"
                            Dim button = TryCast(found, Button)
                            If button Is Nothing OrElse Not button.IsEnabled Then Console.WriteLine("no enabled button " & words(1)) Else button.OnClick()
                        Case "select"
                            If TypeOf found Is Selector Then CType(found, Selector).SelectedIndex = CInt(words(2)) Else Console.WriteLine("no list " & words(1))
                        Case "settings"
                            Window.Current.Pane.Open(words.ElementAtOrDefault(1))
                        Case Else
                            Console.WriteLine("commands: show, click X, select X N, settings [LABEL]")
                    End Select
                Catch ex As Exception
                    Console.WriteLine(ex.Message)
                End Try
                line = Console.ReadLine()
            Loop
        End Sub

        ' The visible element whose x:Name, or a button's Content, is name.
        Private Shared Function Find(element As FrameworkElement, name As String) As FrameworkElement
            If element Is Nothing OrElse element.Visibility = Visibility.Collapsed Then Return Nothing
            If element.Name = name OrElse (TypeOf element Is Button AndAlso CStr(CType(element, Button).Content) = name) Then Return element
            Return element.Children.Select(Function(child) Find(child, name)).FirstOrDefault(Function(e) e IsNot Nothing)
        End Function

        Private Shared Sub Show(element As FrameworkElement, depth As Integer)
            If element Is Nothing OrElse element.Visibility = Visibility.Collapsed Then Return
            Dim parts As New List(Of String) From {element.GetType().Name, element.Name}
            If TypeOf element Is Button Then parts.Add(CType(element, Button).Content)
            If TypeOf element Is TextBlock Then parts.Add(CType(element, TextBlock).Text)
            If TypeOf element Is Control AndAlso Not CType(element, Control).IsEnabled Then parts.Add("(disabled)")
            If TypeOf element Is Selector Then
                Dim list = CType(element, Selector)
                parts.Add("[" & String.Join(" | ", list.Items.Select(AddressOf Describe)) & "] selected " & list.SelectedIndex)
            End If
            Console.WriteLine(New String(" "c, 2 * depth) & String.Join(" ", parts.Where(Function(p) Not String.IsNullOrEmpty(p))))
            For Each child In element.Children
                Show(child, depth + 1)
            Next
        End Sub

        ' A list item: a string as itself, another as its properties, a BitmapImage as its byte count.
        Private Shared Function Describe(item As Object) As String
            If TypeOf item Is BitmapImage Then Return CType(item, BitmapImage).ByteCount & " bytes"
            If item Is Nothing OrElse TypeOf item Is String Then Return item
            Return String.Join(", ", item.GetType().GetProperties().Select(Function(p) p.Name & "=" & Describe(p.GetValue(item))))
        End Function

        ' Builds the elements of the component's .xaml, in the program's folder, that the stand-in has.
        Public Shared Sub LoadComponent(component As Object, resourceLocator As Uri)
            Dim root = XElement.Load(Path.Combine(AppContext.BaseDirectory, resourceLocator.AbsolutePath.TrimStart("/"c)))
            For Each node In root.Elements()
                Build(node, component, component)
            Next
        End Sub

        ' Property elements (Grid.RowDefinitions) and elements that the stand-in lacks are left out with
        ' what they hold.
        Private Shared Sub Build(node As XElement, parent As FrameworkElement, component As Object)
            Dim type = GetType(Control).Assembly.GetType("Windows.UI.Xaml.Controls." & node.Name.LocalName)
            If type Is Nothing Then Return
            Dim element As FrameworkElement = Activator.CreateInstance(type)
            parent.Add(element)
            Dim members = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
            For Each attribute In node.Attributes()
                Select Case attribute.Name.LocalName
                    Case "Name"
                        element.Name = attribute.Value
                        component.GetType().GetProperty(attribute.Value, members).SetValue(component, element)
                    Case "Content", "Text"
                        type.GetProperty(attribute.Name.LocalName).SetValue(element, attribute.Value)
                    Case "Click"
                        Dim handler = component.GetType().GetMethod(attribute.Value, members)
                        AddHandler CType(element, Button).Click,
                            Sub(sender, e) handler.Invoke(component, If(handler.GetParameters().Length = 0, Nothing, {sender, e}))
                End Select
            Next
            For Each child In node.Elements()
                Build(child, element, component)
            Next
        End Sub
    End Class
End Namespace

Namespace Windows.UI.Xaml.Controls

    Public Class Control : Inherits FrameworkElement
        Public Property IsEnabled As Boolean = True
    End Class

    Public Class UserControl : Inherits Control : End Class

    Public Class Page : Inherits UserControl

        Protected Overridable Sub OnNavigatedTo(e As NavigationEventArgs)
        End Sub

        Friend Sub NavigatedTo()
            ' NavigationEventArgs carries nothing here, unlike Windows, which passes the
            ' navigation parameter and mode.
            OnNavigatedTo(New NavigationEventArgs)
        End Sub
    End Class

    Public Class Frame : Inherits Control

        ' Creates the page, shows it in place of the one before, and tells it that it was navigated to.
        Public Function Navigate(sourcePageType As Type) As Boolean
            ' No back stack is kept and True is always returned; Windows records history and
            ' returns False when navigation fails.
            Dim page As Page = Activator.CreateInstance(sourcePageType)
            Children.Clear()
            Add(page)
            page.NavigatedTo()
            Return True
        End Function
    End Class

    Public Class Button : Inherits Control
        Public Property Content As Object
        Public Event Click(sender As Object, e As RoutedEventArgs)

        Friend Sub OnClick()
            RaiseEvent Click(Me, New RoutedEventArgs)
        End Sub
    End Class

    Public Class TextBlock : Inherits FrameworkElement
        Public Property Text As String
    End Class

    Public Class CaptureElement : Inherits FrameworkElement
        Public Property Source As MediaCapture
    End Class

    ' Plays no sound.
    Public Class MediaElement : Inherits FrameworkElement
        Public Sub Play()
        End Sub
    End Class

    Public Class HyperlinkButton : Inherits Button : End Class
    Public Class SelectionChangedEventArgs : End Class
    Public Class ComboBox : Inherits Selector : End Class
    Public Class FlipView : Inherits Selector : End Class
    Public Class GridView : Inherits Selector : End Class
    Public Class Grid : Inherits FrameworkElement : End Class
    Public Class StackPanel : Inherits FrameworkElement : End Class
    Public Class ScrollViewer : Inherits FrameworkElement : End Class
End Namespace

Namespace Windows.UI.Xaml.Controls.Primitives

    Public Class Selector : Inherits Control
        Private index As Integer = -1
        Public ReadOnly Property Items As New List(Of Object)
        Public Event SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        ' Outside -1 to the last item it throws, as Windows does.
        Public Property SelectedIndex As Integer
            Get
                Return index
            End Get
            Set(value As Integer)
                If value < -1 OrElse value >= Items.Count Then Throw New ArgumentOutOfRangeException(NameOf(SelectedIndex))
                If value = index Then Return
                index = value
                ' The event args carry no AddedItems or RemovedItems, as they do in Windows.
                RaiseEvent SelectionChanged(Me, New SelectionChangedEventArgs)
            End Set
        End Property

        ' New items clear the selection; a FlipView then shows its first item.
        Public WriteOnly Property ItemsSource As Object
            Set(value As Object)
                Items.Clear()
                If value IsNot Nothing Then Items.AddRange(CType(value, IEnumerable).Cast(Of Object)())
                SelectedIndex = -1
                If TypeOf Me Is FlipView AndAlso Items.Count > 0 Then SelectedIndex = 0
            End Set
        End Property
    End Class

    Public Class Popup : Inherits FrameworkElement
        ''' <summary>
        ''' IsOpen changes nothing because only Visibility hides elements from the host, whereas
        ''' Windows draws a popup's child only while it is open.
        ''' </summary>
        Public Property IsOpen As Boolean
    End Class
End Namespace

Namespace Windows.UI.Xaml.Navigation
    Public Class NavigationEventArgs : End Class
End Namespace

Namespace Windows.UI.Xaml.Media.Imaging
    Public Class BitmapImage
        Friend ByteCount As Integer

        Public Sub SetSource(streamSource As IRandomAccessStreamWithContentType)
            ' Only the byte count is kept and nothing is decoded; a stream not made by
            ' StorageFile.OpenReadAsync throws an invalid cast.
            ByteCount = CType(streamSource, FileContent).Bytes.Length
        End Sub
    End Class
End Namespace

Namespace Windows.ApplicationModel.Activation
    Public Class LaunchActivatedEventArgs : End Class
End Namespace
