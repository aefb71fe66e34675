' Stand-in for Outlook 2007 (Microsoft.Office.Interop.Outlook): its objects, with the host's part,
' loading an add-in by ProgId, opening and closing windows and raising their events, showing the
' compose ribbon and form regions, and the options and folder-properties pages.
Imports Extensibility
Imports Microsoft.Office.Core

Namespace Global.Microsoft.Office.Interop.Outlook

    ''' <summary>
    ''' Outlook's olFormatUnspecified (0) is left out here.
    ''' </summary>
    Public Enum OlBodyFormat
        olFormatPlain = 1
        olFormatHTML = 2
        olFormatRichText = 3
    End Enum

    Public Enum OlFormRegionMode
        olFormRegionCompose = 1
    End Enum

    Public Enum OlFormRegionSize
        olFormRegionTypeAdjoining = 1
    End Enum

    Public Enum OlFormRegionIcon
        olFormRegionIconDefault = 1
    End Enum

    Public Class Application
        Public Event OptionsPagesAdd(ByVal Pages As PropertyPages)

        ''' <summary>
        ''' Settable here, so that tests can pose as other versions; in Outlook, Version is
        ''' read-only.
        ''' </summary>
        Public Property Version As String = "12.0.0.0"
        Public ReadOnly Property Explorers As New Explorers
        Public ReadOnly Property Inspectors As Inspectors
        Private ReadOnly m_objNS As New [NameSpace]
        Private ReadOnly m_colAddIns As New List(Of COMAddIn)

        Public Sub New()
            Inspectors = New Inspectors(Me)
        End Sub

        ''' <summary>
        ''' Type is ignored here, whereas Outlook accepts only "MAPI".
        ''' </summary>
        Public Function GetNamespace(ByVal Type As String) As [NameSpace]
            Return m_objNS
        End Function

        ''' <summary>
        ''' The newest window stands for the active one here, with no notion of focus.
        ''' </summary>
        Public Function ActiveExplorer() As Explorer
            Return Explorers.Newest
        End Function

        Public Function ActiveInspector() As Inspector
            Return Inspectors.Newest
        End Function

        ''' <summary>Host's part: creates the add-in by ProgId and connects it at startup.</summary>
        Public Function LoadAddIn(ByVal ProgId As String, ByVal ParamArray FormRegions As String()) As COMAddIn
            Dim addIn As New COMAddIn(ProgId, FormRegions)
            Dim custom As Array = New Object() {}
            m_colAddIns.Add(addIn)
            DirectCast(addIn.Instance, IDTExtensibility2).OnConnection(Me, ext_ConnectMode.ext_cm_Startup, addIn, custom)
            TryCast(addIn.Instance, ICustomTaskPaneConsumer)?.CTPFactoryAvailable(New CTPFactory)
            DirectCast(addIn.Instance, IDTExtensibility2).OnStartupComplete(custom)
            Return addIn
        End Function

        ''' <summary>Host's part, after NewInspector for a mail: the compose ribbon (once per add-in) and the registered form regions.</summary>
        Friend Sub ShowCompose(ByVal Inspector As Inspector)
            For Each addIn As COMAddIn In m_colAddIns
                Dim ribbonUser As IRibbonExtensibility = TryCast(addIn.Instance, IRibbonExtensibility)
                If ribbonUser IsNot Nothing AndAlso Not addIn.RibbonAsked Then
                    addIn.RibbonAsked = True
                    Dim xml As String = ribbonUser.GetCustomUI("Microsoft.Outlook.Mail.Compose")
                    If xml <> "" Then
                        addIn.Ribbon = New RibbonUI(addIn.Instance, xml)
                        If addIn.Ribbon.OnLoad IsNot Nothing Then CallByName(addIn.Instance, addIn.Ribbon.OnLoad, CallType.Method, addIn.Ribbon)
                    End If
                End If
                Dim regionUser As FormRegionStartup = TryCast(addIn.Instance, FormRegionStartup)
                If regionUser Is Nothing Then Continue For
                For Each name As String In addIn.FormRegions
                    If regionUser.GetFormRegionStorage(name, Inspector.CurrentItem, 0, OlFormRegionMode.olFormRegionCompose, OlFormRegionSize.olFormRegionTypeAdjoining) IsNot Nothing Then
                        regionUser.BeforeFormRegionShow(New FormRegion(Inspector))
                    End If
                Next
            Next
        End Sub

        ''' <summary>Host's part: the Tools > Options dialog asks the add-ins for pages.</summary>
        Public Function ShowOptions() As PropertyPages
            Dim pages As New PropertyPages
            RaiseEvent OptionsPagesAdd(pages)
            Return pages
        End Function

        ''' <summary>Host's part: Outlook quits and disconnects every add-in.</summary>
        Public Sub Quit()
            ' Windows stay open and raise no Close here, whereas Outlook closes its windows as it
            ' quits.
            Dim custom As Array = New Object() {}
            For Each addIn As COMAddIn In m_colAddIns
                DirectCast(addIn.Instance, IDTExtensibility2).OnBeginShutdown(custom)
                DirectCast(addIn.Instance, IDTExtensibility2).OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, custom)
            Next
            m_colAddIns.Clear()
        End Sub
    End Class

    Public Class [NameSpace]
        Public Event OptionsPagesAdd(ByVal Pages As PropertyPages, ByVal Folder As MAPIFolder)

        ''' <summary>Host's part: a folder's properties dialog asks the add-ins for pages.</summary>
        Public Function ShowFolderProperties(ByVal Folder As MAPIFolder) As PropertyPages
            Dim pages As New PropertyPages
            RaiseEvent OptionsPagesAdd(pages, Folder)
            Return pages
        End Function
    End Class

    Public Class MAPIFolder
        Public Property Name As String
    End Class

    Public Class PropertyPages
        Public ReadOnly Pages As New List(Of Object)
        Public ReadOnly Titles As New List(Of String)

        Public Sub Add(ByVal Page As Object, ByVal Title As String)
            Pages.Add(Page)
            Titles.Add(Title)
        End Sub
    End Class

    ''' <summary>Implemented by an add-in's options page; the stand-in's dialogs call none of its members.</summary>
    Public Interface PropertyPage
    End Interface

    ''' <summary>An open window. Host's part: closing it (it leaves its collection, then Close is raised).</summary>
    Public MustInherit Class Window
        Public Event Close()
        Friend Windows As IList

        Public Sub CloseWindow()
            Windows.Remove(Me)
            RaiseEvent Close()
        End Sub
    End Class

    Public MustInherit Class WindowList(Of T As Window)
        Private ReadOnly m_colWindows As New List(Of T)

        Public ReadOnly Property Count As Integer
            Get
                Return m_colWindows.Count
            End Get
        End Property

        Public Function Item(ByVal Index As Integer) As T
            Return m_colWindows(Index - 1)
        End Function

        Friend Function Newest() As T
            Return m_colWindows.LastOrDefault()
        End Function

        Protected Function Open(ByVal Window As T) As T
            Window.Windows = m_colWindows
            m_colWindows.Add(Window)
            Return Window
        End Function
    End Class

    Public Class Explorers
        Inherits WindowList(Of Explorer)
        Public Event NewExplorer(ByVal Explorer As Explorer)

        ''' <summary>Host's part: opens an explorer window.</summary>
        Public Function Add() As Explorer
            ' Outlook's Explorers.Add takes a required folder to show, which this stub does
            ' without.
            Dim expl As Explorer = Open(New Explorer)
            RaiseEvent NewExplorer(expl)
            Return expl
        End Function
    End Class

    Public Class Explorer
        Inherits Window
        Public ReadOnly Property CommandBars As New CommandBars
    End Class

    Public Class Inspectors
        Inherits WindowList(Of Inspector)
        Public Event NewInspector(ByVal Inspector As Inspector)
        Private ReadOnly m_objApp As Application

        Friend Sub New(ByVal App As Application)
            m_objApp = App
        End Sub

        ''' <summary>Host's part: opens a window on the item; a mail's gets the compose ribbon and form regions.</summary>
        Public Function Add(ByVal Item As Object) As Inspector
            Dim insp As Inspector = Open(New Inspector With {.CurrentItem = Item})
            RaiseEvent NewInspector(insp)
            If TypeOf Item Is MailItem Then m_objApp.ShowCompose(insp)
            Return insp
        End Function
    End Class

    Public Class Inspector
        Inherits Window
        Public Property CurrentItem As Object
    End Class

    Public Class MailItem
        Public Event PropertyChange(ByVal Name As String)
        ''' <summary>
        ''' Every new mail starts as HTML here, whereas Outlook takes the default from the user's
        ''' mail-format option.
        ''' </summary>
        Private m_Format As OlBodyFormat = OlBodyFormat.olFormatHTML

        Public Property BodyFormat As OlBodyFormat
            Get
                Return m_Format
            End Get
            Set(ByVal value As OlBodyFormat)
                m_Format = value
                RaiseEvent PropertyChange("BodyFormat")
            End Set
        End Property
    End Class

    Public Class NoteItem
    End Class

    Public Class FormRegion
        Public ReadOnly Property Inspector As Inspector

        Friend Sub New(ByVal Inspector As Inspector)
            Me.Inspector = Inspector
        End Sub
    End Class

    Public Interface FormRegionStartup
        Function GetFormRegionStorage(ByVal FormRegionName As String, ByVal Item As Object, ByVal LCID As Integer, ByVal FormRegionMode As OlFormRegionMode, ByVal FormRegionSize As OlFormRegionSize) As Object
        Sub BeforeFormRegionShow(ByVal FormRegion As FormRegion)
        Function GetFormRegionManifest(ByVal FormRegionName As String, ByVal LCID As Integer) As Object
        Function GetFormRegionIcon(ByVal FormRegionName As String, ByVal LCID As Integer, ByVal Icon As OlFormRegionIcon) As Object
    End Interface

End Namespace
