' Stand-in for SolidWorks, the CAD system that loads FenleLix, which can't be had here: only the
' types and members that the add-in calls. It holds the menu items that it is given and an
' open document's feature tree, and works on them as the host would.

Namespace SolidWorks.Interop.swpublished
    Public Interface SwAddin
        Function ConnectToSW(ByVal ThisSW As Object, ByVal Cookie As Integer) As Boolean
        Function DisconnectFromSW() As Boolean
    End Interface
End Namespace

Namespace SolidWorks.Interop.swconst
    Public Enum swDocumentTypes_e
        swDocNONE = 0
        swDocASSEMBLY = 2
    End Enum
End Namespace

Namespace SolidWorksTools
    <AttributeUsage(AttributeTargets.Class)>
    Public Class SwAddinAttribute
        Inherits Attribute
        Public Property Description As String
        Public Property Title As String
        Public Property LoadAtStartup As Boolean
    End Class
End Namespace

Namespace SolidWorks.Interop.sldworks
    ''' <summary>
    ''' Base of the objects that the add-in hands to Marshal.ReleaseComObject. Mono takes a class
    ''' derived from a ComImport class as a COM object once that class has registered a creation
    ''' callback in its own Shared Sub New.
    ''' </summary>
    <ComImport(), Guid("3d8f6a52-1c4b-4e97-8a0d-5b2e7c9f1a36")>
    Public Class ComObject
    End Class

    Friend Module ComObjects
        Friend Sub Register()
            ExtensibleClassFactory.RegisterObjectCreationCallback(Function(aggregator As IntPtr) Marshal.GetIUnknownForObject(New Object()))
        End Sub
    End Module

    Public Class SldWorks
        Inherits ComObject
        ' Each item is its document type and its "item@menu" string.
        Private ReadOnly Property MenuItems As New List(Of KeyValuePair(Of Integer, String))

        Shared Sub New()
            Register()
        End Sub

        Public Sub New(ByVal Revision As String)
            RevisionNumber = Revision
            Frame = New Frame(MenuItems)
        End Sub

        Public ReadOnly Property RevisionNumber As String
        Public ReadOnly Property Frame As Frame
        Public Property ActiveDoc As Object

        Public Function SetAddinCallbackInfo(ByVal ModuleHandle As Integer, ByVal AddinCallbacks As Object, ByVal Cookie As Integer) As Boolean
            Return True
        End Function

        Public Sub AddMenuItem3(ByVal DocumentType As Integer, ByVal Cookie As Integer, ByVal MenuItem As String, ByVal Position As Integer, ByVal MenuCallback As String, ByVal MenuEnableMethod As String, ByVal HintString As String, ByVal BitmapFileName As String)
            MenuItems.Add(New KeyValuePair(Of Integer, String)(DocumentType, MenuItem))
        End Sub

        Public Sub AddMenuItem4(ByVal DocumentType As Integer, ByVal Cookie As Integer, ByVal MenuItem As String, ByVal Position As Integer, ByVal MenuCallback As String, ByVal MenuEnableMethod As String, ByVal HintString As String, ByVal BitmapFileName As String)
            AddMenuItem3(DocumentType, Cookie, MenuItem, Position, MenuCallback, MenuEnableMethod, HintString, BitmapFileName)
        End Sub

        Public Function RemoveMenu(ByVal DocType As Integer, ByVal MenuItemString As String, ByVal CallbackFcnAndModule As String) As Boolean
            Return MenuItems.Remove(New KeyValuePair(Of Integer, String)(DocType, MenuItemString))
        End Function
    End Class

    Public Class Frame
        Private ReadOnly MenuItems As List(Of KeyValuePair(Of Integer, String))

        Friend Sub New(ByVal MenuItems As List(Of KeyValuePair(Of Integer, String)))
            Me.MenuItems = MenuItems
        End Sub

        Public Function GetSubMenuCount(ByVal DocType As Integer, ByVal MenuName As String) As Integer
            Return GetSubMenus(DocType, MenuName).Length
        End Function

        ''' <summary>The names of the items under the menu, in the order that they were added.</summary>
        Public Function GetSubMenus(ByVal DocType As Integer, ByVal MenuName As String) As String()
            Return (From item In MenuItems Where item.Key = DocType AndAlso item.Value.EndsWith("@" & MenuName)
                    Select item.Value.Substring(0, item.Value.Length - MenuName.Length - 1)).ToArray()
        End Function
    End Class

    Public Class ModelDoc2
        Inherits ComObject

        Shared Sub New()
            Register()
        End Sub

        ''' <summary>The feature tree in its current order.</summary>
        Public ReadOnly Property Features As New List(Of Feature)
        ''' <summary>True while the document has unsaved changes.</summary>
        Public Property SaveFlag As Boolean

        Public Sub AddFeature(ByVal TypeName As String, Optional ByVal Specific As Object = Nothing)
            Features.Add(New Feature(Me, TypeName, Specific))
        End Sub

        Public Function GetSaveFlag() As Boolean
            Return SaveFlag
        End Function

        Public Function Save3(ByVal Options As Integer, ByRef Errors As Integer, ByRef Warnings As Integer) As Boolean
            SaveFlag = False
            Return True
        End Function

        Public Function FirstFeature() As Object
            Return Features.FirstOrDefault()
        End Function
    End Class

    Public Class AssemblyDoc
        Inherits ModelDoc2

        Shared Sub New()
            Register()
        End Sub

        ''' <summary>
        ''' Moves the component's feature to just before the destination's feature: WhereToMove 2,
        ''' the only place that the add-in asks for.
        ''' </summary>
        Public Function ReorderComponents(ByVal ComponentsToMove As Component2, ByVal Destination As Component2, ByVal WhereToMove As Integer) As Boolean
            If WhereToMove <> 2 Then Return False
            Dim moved As Feature = FeatureOf(ComponentsToMove)
            Features.Remove(moved)
            Features.Insert(Features.IndexOf(FeatureOf(Destination)), moved)
            SaveFlag = True
            Return True
        End Function

        Private Function FeatureOf(ByVal Comp As Component2) As Feature
            Return Features.Find(Function(f As Feature) f.GetSpecificFeature2() Is Comp)
        End Function
    End Class

    Public Class Feature
        Inherits ComObject
        Private ReadOnly Property Document As ModelDoc2
        Private ReadOnly Property TypeName As String
        Private ReadOnly Property Specific As Object

        Shared Sub New()
            Register()
        End Sub

        Friend Sub New(ByVal Document As ModelDoc2, ByVal TypeName As String, ByVal Specific As Object)
            Me.Document = Document
            Me.TypeName = TypeName
            Me.Specific = Specific
        End Sub

        Public Function GetTypeName2() As String
            Return TypeName
        End Function

        Public Function GetSpecificFeature2() As Object
            Return Specific
        End Function

        Public Function GetNextFeature() As Object
            Return Document.Features.ElementAtOrDefault(Document.Features.IndexOf(Me) + 1)
        End Function
    End Class

    Public Class Component2
        Inherits ComObject
        Private ReadOnly Property PathName As String

        Shared Sub New()
            Register()
        End Sub

        Public Sub New(ByVal Name2 As String, ByVal PathName As String)
            Me.Name2 = Name2
            Me.PathName = PathName
        End Sub

        Public ReadOnly Property Name2 As String

        Public Function GetPathName() As String
            Return PathName
        End Function
    End Class
End Namespace
