' Test helper: plays the web page and the plug-in around one start of the designer, the way
' examples/Host does, and reaches the elements a person would click.
Imports System.IO
Imports System.IO.IsolatedStorage
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Browser
Imports System.Windows.Controls
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Designer
    Public Const StorageFile As String = "torletix_shield2.txt"

    Public ReadOnly Blazons As New List(Of String)
    Public ReadOnly Evaluated As New List(Of String)
    Public ShieldChanges As Integer
    Public ShieldResets As Integer
    Public ReadOnly App As ShieldDesigner.App

    ''' <summary>Starts the designer in the given mode (devmode on) on a store holding savedShield, or on a fresh store.</summary>
    Public Sub New(ByVal mode As String, Optional ByVal savedShield As String = Nothing)
        HtmlPage.Window.SetProperty("UpdateBlazon", New ScriptObject(Function(a) Record(Blazons, a(0))))
        HtmlPage.Window.SetProperty("SetShieldChanges", New ScriptObject(Function(a) Count(ShieldChanges)))
        HtmlPage.Window.SetProperty("ResetShieldChanges", New ScriptObject(Function(a) Count(ShieldResets)))
        HtmlPage.Window.SetProperty("eval", New ScriptObject(Function(a) Record(Evaluated, a(0))))
        Directory.SetCurrentDirectory(AppContext.BaseDirectory)
        Using store As IsolatedStorageFile = IsolatedStorageFile.GetUserStoreForApplication()
            If store.FileExists(StorageFile) Then store.DeleteFile(StorageFile)
            If savedShield IsNot Nothing Then
                Using writer As New StreamWriter(store.CreateFile(StorageFile))
                    writer.Write(savedShield)
                End Using
            End If
        End Using
        App = New ShieldDesigner.App()
        App.Start(New Dictionary(Of String, String) From {{"mode", mode}, {"devmode", "1"}})
    End Sub

    Public ReadOnly Property Page As ShieldDesigner.Page
        Get
            Return CType(App.RootVisual, ShieldDesigner.Page)
        End Get
    End Property

    Public ReadOnly Property Blazon As String
        Get
            Return Blazons.Last()
        End Get
    End Property

    Public Function Find(Of T)(ByVal name As String) As T
        Return CType(Page.FindName(name), T)
    End Function

    Public Sub Click(ByVal buttonName As String)
        Find(Of Button)(buttonName).RaiseClick()
    End Sub

    ''' <summary>Clicks the tool icon the page draws into the named canvas: AddFieldDivision, AddOrdinary or DeleteSelected.</summary>
    Public Sub ClickTool(ByVal toolName As String)
        Find(Of Canvas)(toolName).Children.OfType(Of Canvas)().First().RaiseMouseLeftButtonUp()
    End Sub

    ''' <summary>Clicks the element in the named area whose Tag is tag.</summary>
    Public Sub ClickTagged(ByVal areaName As String, ByVal tag As Object)
        Tagged(areaName, tag).RaiseMouseLeftButtonUp()
    End Sub

    Public Function Tagged(ByVal areaName As String, ByVal tag As Object) As FrameworkElement
        Return Descendants(Find(Of Panel)(areaName)).OfType(Of FrameworkElement)().First(Function(e) Equals(e.Tag, tag))
    End Function

    ''' <summary>The sample in the named area that stands just before the label text.</summary>
    Public Function Labelled(ByVal areaName As String, ByVal label As String) As UIElement
        Dim children As IList(Of UIElement) = Find(Of Panel)(areaName).Children
        Dim index As Integer = children.IndexOf(children.OfType(Of TextBlock)().First(Function(t) t.Text = label))
        Return children.Take(index).OfType(Of Canvas)().Last()
    End Function

    ''' <summary>
    ''' The shapes on the main shield for a field part (itemNum 1 to 3) or a charge (its index): their Tag
    ''' is the page's screen item.
    ''' </summary>
    Public Function ShieldItems(ByVal isCharge As Boolean, ByVal itemNum As Integer) As List(Of FrameworkElement)
        Return Descendants(Find(Of Panel)("ShieldArea")).OfType(Of FrameworkElement)().Where(
            Function(e) e.Tag IsNot Nothing AndAlso e.Tag.GetType().Name = "screenItem" AndAlso
                CInt(ItemField(e.Tag, "areaType")) = If(isCharge, 1, 0) AndAlso CInt(ItemField(e.Tag, "itemNum")) = itemNum).ToList()
    End Function

    ''' <summary>Whether the shape drawn last on the main shield, the one on top, is a charge. Each redraw adds its shapes over the last.</summary>
    Public Function TopIsCharge() As Boolean
        Return CInt(ItemField(CType(Find(Of Panel)("ShieldArea").Children.Last(), FrameworkElement).Tag, "areaType")) = 1
    End Function

    Public Function SavedShield() As String
        Using store As IsolatedStorageFile = IsolatedStorageFile.GetUserStoreForApplication()
            Using reader As New StreamReader(store.OpenFile(StorageFile, FileMode.Open))
                Return reader.ReadToEnd()
            End Using
        End Using
    End Function

    Public Shared Function Descendants(ByVal root As UIElement) As IEnumerable(Of UIElement)
        Dim panel As Panel = TryCast(root, Panel)
        If panel Is Nothing Then Return {root}
        Return {root}.Concat(panel.Children.SelectMany(Function(c) Descendants(c)))
    End Function

    Private Shared Function ItemField(ByVal item As Object, ByVal name As String) As Object
        Return item.GetType().GetField(name, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(item)
    End Function

    Private Shared Function Record(ByVal list As List(Of String), ByVal value As Object) As Object
        list.Add(CStr(value))
        Return Nothing
    End Function

    Private Shared Function Count(ByRef counter As Integer) As Object
        counter += 1
        Return Nothing
    End Function
End Class
