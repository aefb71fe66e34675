' Stand-in for the Office type library (Microsoft.Office.Core): the add-in record, the ribbon and
' the custom task panes, with the host's side of each. The command bars are in CommandBars.vb.
Imports System.Windows.Forms

Namespace Global.Microsoft.Office.Core

    Public Enum MsoCTPDockPosition
        msoCTPDockPositionRight = 2
    End Enum

    Public Enum MsoCTPDockPositionRestrict
        msoCTPDockPositionRestrictNoChange = 1
    End Enum

    ''' <summary>
    ''' One loaded add-in. Host's part: the object it created by ProgId, the form regions registered
    ''' for it and the compose ribbon it was given.
    ''' </summary>
    Public Class COMAddIn
        Public ReadOnly Property ProgId As String
        Public Property [Object] As Object
        Friend ReadOnly Instance As Object
        Public Property Ribbon As RibbonUI
        Friend ReadOnly FormRegions As String()
        Friend RibbonAsked As Boolean

        Friend Sub New(ByVal ProgId As String, ByVal FormRegions As String())
            Me.ProgId = ProgId
            Me.FormRegions = FormRegions
            Instance = CreateObject(ProgId)
        End Sub
    End Class

    Public Interface IRibbonExtensibility
        Function GetCustomUI(ByVal RibbonID As String) As String
    End Interface

    Public Interface IRibbonUI
        Sub InvalidateControl(ByVal ControlID As String)
    End Interface

    Public Interface IRibbonControl
        ReadOnly Property Id As String
        ReadOnly Property Context As Object
    End Interface

    Public Class RibbonControl
        Implements IRibbonControl

        Public ReadOnly Property Id As String Implements IRibbonControl.Id
        Public ReadOnly Property Context As Object Implements IRibbonControl.Context

        Public Sub New(ByVal Id As String, ByVal Context As Object)
            Me.Id = Id
            Me.Context = Context
        End Sub
    End Class

    ''' <summary>
    ''' The ribbon built from an add-in's XML. Host's part: clicking a control and asking a control's
    ''' getX callback, each by the callback name that the XML gives, called on the add-in.
    ''' </summary>
    Public Class RibbonUI
        Implements IRibbonUI

        Public ReadOnly Invalidated As New List(Of String)
        Private ReadOnly m_objAddIn As Object
        Private ReadOnly m_xmlUI As XDocument

        Public Sub New(ByVal AddIn As Object, ByVal CustomUI As String)
            m_objAddIn = AddIn
            m_xmlUI = XDocument.Parse(CustomUI)
        End Sub

        Public ReadOnly Property OnLoad As String
            Get
                Return CStr(m_xmlUI.Root.Attribute("onLoad"))
            End Get
        End Property

        Public Sub InvalidateControl(ByVal ControlID As String) Implements IRibbonUI.InvalidateControl
            Invalidated.Add(ControlID)
        End Sub

        Private Function Element(ByVal Id As String) As XElement
            Return m_xmlUI.Descendants().First(Function(e) CStr(e.Attribute("id")) = Id)
        End Function

        ''' <summary>Calls the control's getX callback, e.g. Ask("VB1", "getLabel", inspector).</summary>
        Public Function Ask(ByVal Id As String, ByVal GetCallback As String, ByVal Window As Object) As Object
            Return CallByName(m_objAddIn, CStr(Element(Id).Attribute(GetCallback)), CallType.Method, New RibbonControl(Id, Window))
        End Function

        ''' <summary>A toggle button gets onAction(control, Not getPressed), any other control onAction(control).</summary>
        Public Sub Click(ByVal Id As String, ByVal Window As Object)
            Dim el As XElement = Element(Id)
            Dim control As New RibbonControl(Id, Window)
            If el.Name.LocalName = "toggleButton" Then
                CallByName(m_objAddIn, CStr(el.Attribute("onAction")), CallType.Method, control, Not CBool(Ask(Id, "getPressed", Window)))
            Else
                CallByName(m_objAddIn, CStr(el.Attribute("onAction")), CallType.Method, control)
            End If
        End Sub
    End Class

    Public Interface ICustomTaskPaneConsumer
        Sub CTPFactoryAvailable(ByVal CTPFactoryInst As ICTPFactory)
    End Interface

    Public Interface ICTPFactory
        Function CreateCTP(ByVal CTPAxID As String, ByVal CTPTitle As String, Optional ByVal CTPParentWindow As Object = Nothing) As CustomTaskPane
    End Interface

    ''' <summary>The host's factory: makes the pane's control by its ProgId.</summary>
    Public Class CTPFactory
        Implements ICTPFactory

        Public Function CreateCTP(ByVal CTPAxID As String, ByVal CTPTitle As String, Optional ByVal CTPParentWindow As Object = Nothing) As CustomTaskPane Implements ICTPFactory.CreateCTP
            Return New CustomTaskPane(DirectCast(CreateObject(CTPAxID), Control), CTPTitle)
        End Function
    End Class

    ''' <summary>A task pane; showing it puts its control in a small form.</summary>
    Public Class CustomTaskPane
        Public Event DockPositionStateChange(ByVal CustomTaskPaneInst As CustomTaskPane)
        Public Event VisibleStateChange(ByVal CustomTaskPaneInst As CustomTaskPane)

        Public ReadOnly Property ContentControl As Control
        Public Property DockPositionRestrict As MsoCTPDockPositionRestrict
        Private m_Dock As MsoCTPDockPosition
        Private m_frmPane As Form

        Friend Sub New(ByVal Content As Control, ByVal Title As String)
            ContentControl = Content
            m_frmPane = New Form With {.Text = Title}
            m_frmPane.Controls.Add(Content)
        End Sub

        Public Property DockPosition As MsoCTPDockPosition
            Get
                Return m_Dock
            End Get
            Set(ByVal value As MsoCTPDockPosition)
                If DockPositionRestrict = MsoCTPDockPositionRestrict.msoCTPDockPositionRestrictNoChange Then Throw New System.Runtime.InteropServices.COMException("The dock position is restricted to no change.")
                m_Dock = value
                RaiseEvent DockPositionStateChange(Me)
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return m_frmPane.Visible
            End Get
            Set(ByVal value As Boolean)
                m_frmPane.Visible = value
                RaiseEvent VisibleStateChange(Me)
            End Set
        End Property
    End Class

End Namespace
