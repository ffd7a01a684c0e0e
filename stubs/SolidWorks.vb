' Stand-in for SolidWorks's interop assemblies (SolidWorks.Interop.sldworks, swconst, swpublished) and
' SolidWorksTools. SolidWorks is a CAD system and is not rebuilt: these are plain types with only the
' members that the add-in calls, doing their work on the state that a caller (a test, the example)
' builds: the revision number, the active document, a drawing's views and their components.
Imports SolidWorks.Interop.swconst

Namespace SolidWorks.Interop.swpublished
    Public Interface SwAddin
        Function ConnectToSW(ByVal ThisSW As Object, ByVal Cookie As Integer) As Boolean
        Function DisconnectFromSW() As Boolean
    End Interface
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

Namespace SolidWorks.Interop.swconst
    Public Enum swDocumentTypes_e
        swDocNONE = 0
        swDocPART = 1
        swDocASSEMBLY = 2
        swDocDRAWING = 3
    End Enum

    Public Enum swDrawingViewTypes_e
        swDrawingSheet = 1
        swDrawingSectionView = 2
        swDrawingDetailView = 3
        swDrawingProjectedView = 4
        swDrawingStandardView = 6
        swDrawingNamedView = 7
    End Enum
End Namespace

Namespace SolidWorks.Interop.sldworks
    Public Class SldWorks
        Public Property RevisionNumber As String
        Public Property ActiveDoc As Object
        Public Property UserControl As Boolean
        ' The object whose public methods the menu callbacks name.
        Public CallbackObject As Object
        Private ReadOnly MenuFrame As New Frame

        Public Function SetAddinCallbackInfo(ByVal ModuleHandle As Long, ByVal AddinCallbacks As Object, ByVal Cookie As Integer) As Boolean
            CallbackObject = AddinCallbacks
            Return True
        End Function

        ' MenuItem is "item@menu"; "@menu" alone makes the menu itself.
        Public Function AddMenuItem3(ByVal DocumentType As Integer, ByVal Cookie As Integer, ByVal MenuItem As String, ByVal Position As Integer, ByVal MenuCallback As String, ByVal MenuEnableMethod As String, ByVal HintString As String, ByVal BitmapFileName As String) As Integer
            MenuFrame.Menus.Add(New KeyValuePair(Of Integer, String)(DocumentType, MenuItem))
            Return MenuFrame.Menus.Count
        End Function

        Public Function RemoveMenu(ByVal DocType As Integer, ByVal MenuItemString As String, ByVal CallbackFcnAndModule As String) As Boolean
            Return MenuFrame.Menus.Remove(New KeyValuePair(Of Integer, String)(DocType, MenuItemString))
        End Function

        Public Function Frame() As Object
            Return MenuFrame
        End Function
    End Class

    Public Class Frame
        Public ReadOnly Menus As New List(Of KeyValuePair(Of Integer, String))

        Public Function GetSubMenus(ByVal DocType As Integer, ByVal MenuName As String) As String()
            Return (From m In Menus
                    Where m.Key = DocType AndAlso m.Value.EndsWith("@" & MenuName) AndAlso Not m.Value.StartsWith("@")
                    Select m.Value.Substring(0, m.Value.Length - MenuName.Length - 1)).ToArray()
        End Function

        Public Function GetSubMenuCount(ByVal DocType As Integer, ByVal MenuName As String) As Integer
            Return GetSubMenus(DocType, MenuName).Length
        End Function
    End Class

    Public Class ModelDoc2
        Public DocumentType As Integer
        Private ReadOnly Properties As New Dictionary(Of String, String)

        Public Shadows Function [GetType]() As Integer
            Return DocumentType
        End Function

        ' Configuration "" holds the custom properties; a configuration's name, its own.
        Public Property CustomInfo2(ByVal Configuration As String, ByVal FieldName As String) As String
            Get
                Dim value As String = ""
                Properties.TryGetValue(Configuration & vbTab & FieldName, value)
                Return value
            End Get
            Set(value As String)
                Properties(Configuration & vbTab & FieldName) = value
            End Set
        End Property
    End Class

    Public Class DrawingDoc
        Inherits ModelDoc2
        ' The sheet comes first, then the views in the order they are added.
        Public ReadOnly Views As New List(Of View) From {New View With {.Type = swDrawingViewTypes_e.swDrawingSheet}}
        Public ReadOnly LayerManager As New LayerMgr

        Public Sub New()
            DocumentType = swDocumentTypes_e.swDocDRAWING
        End Sub

        Public Function GetFirstView() As Object
            For i = 0 To Views.Count - 1
                Views(i).NextView = If(i < Views.Count - 1, Views(i + 1), Nothing)
            Next
            Return Views(0)
        End Function

        Public Function GetLayerManager() As Object
            Return LayerManager
        End Function
    End Class

    Public Class View
        Public Property [Type] As Integer
        Public Lightweight As Boolean
        ' The view's model, whose root component RootDrawingComponent gives once LoadModel has run.
        Public Model As DrawingComponent
        Private Loaded As Boolean
        Friend NextView As View

        Public Function LoadModel() As Boolean
            Loaded = True
            Return Model IsNot Nothing
        End Function

        Public Function IsLightweight() As Boolean
            Return Lightweight
        End Function

        ''' <summary>
        ''' Resolving only clears the flag here. SolidWorks itself loads the view's lightweight
        ''' components fully when resolving.
        ''' </summary>
        Public Function SetLightweightToResolved() As Boolean
            Lightweight = False
            Return True
        End Function

        Public Function GetNextView() As Object
            Return NextView
        End Function

        Public ReadOnly Property RootDrawingComponent As DrawingComponent
            Get
                Return If(Loaded, Model, Nothing)
            End Get
        End Property
    End Class

    Public Class DrawingComponent
        Public Property Name As String = ""
        Public Property Layer As String = ""
        Public Property Component As New Component2
        Public ReadOnly Children As New List(Of DrawingComponent)

        Public Function GetChildrenCount() As Integer
            Return Children.Count
        End Function

        Public Function GetChildren() As Object
            Return Children.ToArray()
        End Function
    End Class

    Public Class Component2
        Public Property ReferencedConfiguration As String = ""
        Public Model As New ModelDoc2

        Public Function GetModelDoc2() As Object
            Return Model
        End Function
    End Class

    Public Class LayerMgr
        Public ReadOnly Layers As New List(Of String)

        ' A layer is known by its name; Nothing for a name that the drawing doesn't hold.
        Public Function GetLayer(ByVal Name As String) As Object
            Return If(Layers.Contains(Name), Name, Nothing)
        End Function

        ''' <summary>
        ''' Only the name is kept. The description, colour, style and width that SolidWorks applies
        ''' to a new layer are ignored here.
        ''' </summary>
        Public Function AddLayer(ByVal Name As String, ByVal Desc As String, ByVal Color As Integer, ByVal Style As Integer, ByVal Width As Integer) As Boolean
            Layers.Add(Name)
            Return True
        End Function
    End Class
End Namespace
