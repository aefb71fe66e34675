' Stand-in for the Office type library's command bars (Microsoft.Office.Core): bars and controls
' that are really added, found and deleted.
Namespace Global.Microsoft.Office.Core

    Public Enum MsoControlType
        msoControlButton = 1
        msoControlComboBox = 4
        msoControlPopup = 10
    End Enum

    Public Enum MsoButtonStyle
        msoButtonCaption = 2
    End Enum

    Public Enum MsoComboStyle
        msoComboNormal = 0
    End Enum

    Public Class CommandBars
        ''' <summary>
        ''' This starts empty, whereas a real Outlook explorer already holds its built-in bars.
        ''' </summary>
        Private ReadOnly m_colBars As New List(Of CommandBar)

        Public ReadOnly Property Count As Integer
            Get
                Return m_colBars.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As CommandBar
            Get
                Return m_colBars(Index - 1)
            End Get
        End Property

        ''' <summary>
        ''' Position, MenuBar and Temporary are ignored, and a name already in use is accepted,
        ''' where Office raises an error.
        ''' </summary>
        Public Function Add(Optional ByVal Name As Object = Nothing, Optional ByVal Position As Object = Nothing, Optional ByVal MenuBar As Object = Nothing, Optional ByVal Temporary As Object = Nothing) As CommandBar
            Dim bar As New CommandBar(Me) With {.Name = CStr(Name)}
            m_colBars.Add(bar)
            Return bar
        End Function

        Friend Sub Remove(ByVal Bar As CommandBar)
            m_colBars.Remove(Bar)
        End Sub
    End Class

    Public Class CommandBar
        Public Property Name As String
        Public Property Enabled As Boolean = True
        Public Property Visible As Boolean
        Public ReadOnly Property Controls As New CommandBarControls
        Private ReadOnly m_colParent As CommandBars

        Friend Sub New(ByVal Parent As CommandBars)
            m_colParent = Parent
        End Sub

        Public Sub Delete()
            m_colParent.Remove(Me)
        End Sub

        ''' <summary>The first control of that type (any, when omitted) and Tag; popups are searched when Recursive.</summary>
        Public Function FindControl(Optional ByVal Type As Object = Nothing, Optional ByVal Id As Object = Nothing, Optional ByVal Tag As Object = Nothing, Optional ByVal Visible As Object = Nothing, Optional ByVal Recursive As Object = Nothing) As CommandBarControl
            For i As Integer = 1 To Controls.Count
                Dim ctl As CommandBarControl = Controls(i)
                ' Id and Visible are ignored here, whereas Office also matches on them.
                If (Type Is Nothing OrElse ctl.Type = CInt(Type)) AndAlso (Tag Is Nothing OrElse ctl.Tag = CStr(Tag)) Then Return ctl
                Dim pop As CommandBarPopup = TryCast(ctl, CommandBarPopup)
                If CBool(Recursive) AndAlso pop IsNot Nothing Then
                    Dim found As CommandBarControl = pop.CommandBar.FindControl(Type, Id, Tag, Visible, Recursive)
                    If found IsNot Nothing Then Return found
                End If
            Next
            Return Nothing
        End Function
    End Class

    Public Class CommandBarControls
        Private ReadOnly m_colControls As New List(Of CommandBarControl)

        Public ReadOnly Property Count As Integer
            Get
                Return m_colControls.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As CommandBarControl
            Get
                Return m_colControls(Index - 1)
            End Get
        End Property

        ''' <summary>Makes a control of that type; a button when the type is omitted.</summary>
        Public Function Add(Optional ByVal Type As Object = Nothing, Optional ByVal Id As Object = Nothing, Optional ByVal Parameter As Object = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal Temporary As Object = Nothing) As CommandBarControl
            ' Id, Parameter and Before are ignored, so no built-in control can be added and every
            ' control goes last.
            Dim ctl As CommandBarControl
            Select Case CType(Type, MsoControlType)
                Case MsoControlType.msoControlPopup
                    ctl = New CommandBarPopup
                Case MsoControlType.msoControlComboBox
                    ctl = New CommandBarComboBox
                Case Else
                    ctl = New CommandBarButton
            End Select
            ctl.Parent = Me
            m_colControls.Add(ctl)
            Return ctl
        End Function

        Friend Sub Remove(ByVal Control As CommandBarControl)
            m_colControls.Remove(Control)
        End Sub
    End Class

    Public Class CommandBarControl
        Public ReadOnly Property Type As MsoControlType
        Public Property Caption As String
        Public Property Tag As String
        ''' <summary>
        ''' New controls start hidden and disabled here, whereas Office adds them visible and
        ''' enabled.
        ''' </summary>
        Public Property Visible As Boolean
        Public Property Enabled As Boolean
        Public Property BeginGroup As Boolean
        Public Property OnAction As String
        Public Property TooltipText As String
        Friend Parent As CommandBarControls

        Protected Sub New(ByVal Type As MsoControlType)
            Me.Type = Type
        End Sub

        Public Sub Delete(Optional ByVal Temporary As Object = Nothing)
            Parent.Remove(Me)
        End Sub
    End Class

    Public Class CommandBarButton
        Inherits CommandBarControl
        Public Property Style As MsoButtonStyle

        Public Sub New()
            MyBase.New(MsoControlType.msoControlButton)
        End Sub
    End Class

    Public Class CommandBarComboBox
        Inherits CommandBarControl
        Public Property Style As MsoComboStyle

        Public Sub New()
            MyBase.New(MsoControlType.msoControlComboBox)
        End Sub
    End Class

    Public Class CommandBarPopup
        Inherits CommandBarControl
        Public ReadOnly Property CommandBar As New CommandBar(Nothing)

        Public Sub New()
            MyBase.New(MsoControlType.msoControlPopup)
        End Sub
    End Class

End Namespace
