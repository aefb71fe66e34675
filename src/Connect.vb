' Connects the add-in to Outlook and routes Outlook, ribbon, form region and task pane callbacks
' to per-window wrapper objects. OnConnection stores the application and hooks the explorer,
' inspector and namespace events, and InitHandler fills shared globals and records the Outlook
' version. Each new non-note inspector is passed to AddInsp with a form region wrapper, the ribbon
' and, for mail, a hidden task pane. The ribbon and form region callbacks later find the matching
' InspWrap in g_colInspWrap by comparing inspector references. Closing the last window or
' disconnecting calls TearDown, which empties the wrapper collections and releases the stored COM
' references once per connection.
Imports System.Runtime.InteropServices
Imports Extensibility
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports Office = Microsoft.Office.Core
Imports Microsoft.Office.Interop.Outlook
Imports System.Windows.Forms

''' <summary>
''' ComVisible exposes the class, including its public ribbon callbacks, to Outlook, which loads it
''' by the GUID and ProgId given here.
''' </summary>
<GuidAttribute("E79C3DDB-C8B2-4920-AF07-20B7D9D670E8"), ProgIdAttribute("VBAddinTemplate.Connect"), ComVisible(True)> _
Public Class Connect
    Implements Extensibility.IDTExtensibility2, IRibbonExtensibility, _
        ICustomTaskPaneConsumer, FormRegionStartup

    'Member variables
    Private addInInstance As Office.COMAddIn
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below receive Outlook events; setting these
    ''' fields to Nothing in TearDown also detaches those handlers.
    ''' </summary>
    Private WithEvents m_objOutlook As Outlook.Application
    Private WithEvents m_objNS As Outlook.NameSpace
    Private WithEvents m_colExplorers As Outlook.Explorers
    ''' <summary>
    ''' Holds one explorer at a time, so the Close handler fires only for the explorer most recently
    ''' stored here, whether from startup, NewExplorer or ActiveExplorer after a close.
    ''' </summary>
    Private WithEvents m_olExplorer As Outlook.Explorer
    Private WithEvents m_colInspectors As Outlook.Inspectors
    ''' <summary>
    ''' Only the inspector last assigned here raises the Close handler; NewInspector overwrites it
    ''' for each new non-note window.
    ''' </summary>
    Private WithEvents m_olInspector As Outlook.Inspector
    ''' <summary>
    ''' Makes TearDown run at most once per connection; OnConnection clears it and TearDown sets it
    ''' at the end.
    ''' </summary>
    Private m_blnTeardown As Boolean
    ''' <summary>
    ''' Becomes True only after InitHandler succeeds, and gates the creation of explorer wrappers.
    ''' </summary>
    Private m_blnInit As Boolean
    Private m_Ribbon As Office.IRibbonUI
    Private m_CTPFactory As ICTPFactory
    ''' <summary>
    ''' Reused for every mail inspector: each NewInspector overwrites it, so its events only track
    ''' the most recently created pane, while the pane itself is handed on to AddInsp.
    ''' </summary>
    Private WithEvents CTP As Microsoft.Office.Core.CustomTaskPane
    ''' <summary>
    ''' Must match the ProgId on the CustomTaskPane class, since CreateCTP creates the pane's
    ''' content from this ProgId.
    ''' </summary>
    Private Const CTP_PROGID As String = "VBAddinTemplate.EmailTaskPane"
    ''' <summary>
    ''' Compared against the FormRegionName that Outlook passes to GetFormRegionStorage.
    ''' </summary>
    Private Const TIME_TRAVEL_FORM_REGION As String = "TimeTravel"
    Private m_FormRegion As Outlook.FormRegion


    'Events from Outlook
    ' Exit and teardown
    Public Sub OnBeginShutdown(ByRef custom As System.Array) _
        Implements Extensibility.IDTExtensibility2.OnBeginShutdown
    End Sub
    ''' <summary>
    ''' Runs TearDown only if a Close handler has not already done it.
    ''' </summary>
    Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) _
        Implements Extensibility.IDTExtensibility2.OnDisconnection
        If m_blnTeardown = False Then TearDown()
    End Sub


    ' Initialize at startup
    Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate
    End Sub
    Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete
    End Sub
    ''' <summary>
    ''' Each failure path in this method ends in TearDown, so a connection that is only partly set
    ''' up releases what it already took.
    ''' </summary>
    Public Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, _
                            ByVal addInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection
        m_blnTeardown = False
        addInInstance = Nothing
        ' TryCast yields Nothing instead of throwing when addInInst is not a COMAddIn, which leads
        ' to the Else branch and TearDown.
        addInInstance = TryCast(addInInst, Office.COMAddIn)
        System.Windows.Forms.Application.EnableVisualStyles()
        If Not addInInstance Is Nothing Then
            Try
                ' Implicit conversion from Object; if the host object is not an Outlook
                ' Application, the cast throws here and the outer Catch tears down.
                m_objOutlook = application
                m_colExplorers = m_objOutlook.Explorers

                Try
                    'Used to help address the addin
                    g_strProgID = addInInstance.ProgId

                    'Make this object available to outside callers
                    addInInstance.Object = Me

                    ' Hooked even with no explorer open, as a compose window may be the first.
                    m_objNS = m_objOutlook.GetNamespace("MAPI")
                    m_colInspectors = m_objOutlook.Inspectors
                    ' InitHandler runs here only when an explorer already exists; otherwise the
                    ' first NewExplorer event performs it, because m_blnInit is still False.
                    If m_colExplorers.Count > 0 Then
                        m_olExplorer = m_objOutlook.Explorers.Item(1)
                        InitHandler()
                        ' AddExpl is skipped if InitHandler failed and left m_blnInit False.
                        If m_blnInit Then AddExpl(m_olExplorer)
                    End If
                Catch exError As System.Exception
                    TearDown()
                End Try

            Catch exError As System.Exception
                TearDown()
            End Try

        Else
            TearDown()
        End If
    End Sub

    Public Function GetFormRegionIcon(ByVal FormRegionName As String, _
        ByVal LCID As Integer, ByVal Icon As Outlook.OlFormRegionIcon) As Object _
        Implements Outlook.FormRegionStartup.GetFormRegionIcon
        Return Nothing
    End Function

    Public Function GetFormRegionManifest(ByVal FormRegionName As String, _
        ByVal LCID As Integer) As Object Implements Outlook.FormRegionStartup.GetFormRegionManifest
        Return ""
    End Function

    Public Function GetFormRegionStorage(ByVal FormRegionName As String, _
        ByVal Item As Object, ByVal LCID As Integer, _
        ByVal FormRegionMode As Outlook.OlFormRegionMode, _
        ByVal FormRegionSize As Outlook.OlFormRegionSize) As Object Implements Outlook.FormRegionStartup.GetFormRegionStorage
        Try
            ' Only the TimeTravel region gets the embedded resource as its storage; any other
            ' region name, or an exception while reading the resource, yields Nothing.
            If FormRegionName = TIME_TRAVEL_FORM_REGION Then
                Return My.Resources.TimeTravel
            Else
                Return Nothing
            End If
        Catch oError As System.Exception
            Debug.WriteLine(oError.Message)
            Return Nothing
        End Try
    End Function

    Public Sub BeforeFormRegionShow(ByVal FormRegion As Microsoft.Office.Interop.Outlook.FormRegion) Implements Microsoft.Office.Interop.Outlook.FormRegionStartup.BeforeFormRegionShow
        'Save a ref to the form region
        'Needed b/c form region properties blank out when closed in Ins.Close()
        m_FormRegion = FormRegion

        'Init the collection of INSP wrapper objects 
        'that will hold the form region
        Dim WR As InspWrap = Nothing
        ' Wrappers are matched by reference identity with Is, so Init runs only on the wrapper
        ' whose inspector is the one showing this region.
        For Each WR In g_colInspWrap
            If WR.Inspector Is FormRegion.Inspector Then
                WR.Region.Init(FormRegion)
            End If
        Next

        WR = Nothing
    End Sub
    Public Sub CTPFactoryAvailable(ByVal CTPFactoryInst As Microsoft.Office.Core.ICTPFactory) Implements Microsoft.Office.Core.ICustomTaskPaneConsumer.CTPFactoryAvailable
        ' NewInspector calls CreateCTP on this field for every mail window, so it is expected to
        ' be set before the first mail inspector opens.
        m_CTPFactory = CTPFactoryInst
    End Sub

    Public Function GetCustomUI(ByVal RibbonID As String) As String _
        Implements Microsoft.Office.Core.IRibbonExtensibility.GetCustomUI
        ' Only the mail compose ribbon is given the CustomRibbon XML resource.
        Select Case RibbonID
            Case "Microsoft.Outlook.Mail.Compose"
                Return My.Resources.CustomRibbon
            Case Else
                Return String.Empty
        End Select
    End Function


    ''' <summary>
    ''' For button VB6, the loop shows the clicked window's task pane and hides the panes of all
    ''' other wrapped inspectors, so only the clicked window's pane stays visible. Wrappers without
    ''' a pane are skipped. control.Context is the inspector whose ribbon was clicked.
    ''' </summary>
    Public Sub VB_Action(ByVal control As Office.IRibbonControl)
        Debug.Print("VB_Action")
        Dim objInsp As Outlook.Inspector = DirectCast(control.Context, Outlook.Inspector)
        Dim WR As InspWrap = Nothing
        If control.Id = "VB6" Then
            Try
                For Each WR In g_colInspWrap
                    If WR.Inspector Is objInsp Then
                        If Not WR.TaskPane Is Nothing Then WR.TaskPane.Visible = True
                    Else
                        If Not WR.TaskPane Is Nothing Then WR.TaskPane.Visible = False
                    End If
                Next
            Catch oError As System.Exception
                MessageBox.Show(oError.Message)
            End Try
        End If
        WR = Nothing
        objInsp = Nothing
    End Sub

    ''' <summary>
    ''' VB1, VB2 and VB3 act as one exclusive group. Pressing VB2, for example, sets PT True, clears
    ''' HTML and RTF, and switches the mail body to plain text. Invalidating all three controls
    ''' makes the ribbon call VBPressed again for each, so the previously checked button clears. The
    ''' pressed argument is not read, so pressing a checked button leaves it checked.
    ''' </summary>
    Public Sub VBToggle(ByVal control As Office.IRibbonControl, ByVal pressed As Boolean)
        Dim objInsp As Outlook.Inspector = DirectCast(control.Context, Outlook.Inspector)
        Dim WR As InspWrap = Nothing
        Try
            For Each WR In g_colInspWrap
                If WR.Inspector Is objInsp Then
                    Select Case control.Id
                        Case "VB1"
                            WR.HTML = True
                            WR.PT = False
                            WR.RTF = False
                            WR.MailItem.BodyFormat = Outlook.OlBodyFormat.olFormatHTML
                            m_Ribbon.InvalidateControl("VB1")
                            m_Ribbon.InvalidateControl("VB2")
                            m_Ribbon.InvalidateControl("VB3")
                        Case "VB2"
                            WR.PT = True
                            WR.HTML = False
                            WR.RTF = False
                            WR.MailItem.BodyFormat = Outlook.OlBodyFormat.olFormatPlain
                            m_Ribbon.InvalidateControl("VB1")
                            m_Ribbon.InvalidateControl("VB2")
                            m_Ribbon.InvalidateControl("VB3")
                        Case "VB3"
                            WR.RTF = True
                            WR.HTML = False
                            WR.PT = False
                            WR.MailItem.BodyFormat = Outlook.OlBodyFormat.olFormatRichText
                            m_Ribbon.InvalidateControl("VB1")
                            m_Ribbon.InvalidateControl("VB2")
                            m_Ribbon.InvalidateControl("VB3")
                        Case Else
                    End Select
                End If
            Next
        Catch oError As System.Exception
            MessageBox.Show(oError.Message)
        End Try
        WR = Nothing
        objInsp = Nothing
    End Sub

    ''' <summary>
    ''' Returns the flag for the control from the wrapper whose inspector is the ribbon's context.
    ''' If no wrapper matches, or the ID is not VB1 to VB3, the loop ends without Return and the
    ''' Function yields the Boolean default, False.
    ''' </summary>
    Public Function VBPressed(ByVal control As Office.IRibbonControl) As Boolean
        Debug.Print("VB_GetPressed " & control.Id.ToString)
        Dim objInsp As Outlook.Inspector = DirectCast(control.Context, Outlook.Inspector)
        Dim WR As InspWrap = Nothing
        Try
            For Each WR In g_colInspWrap
                If WR.Inspector Is objInsp Then
                    Select Case control.Id
                        Case "VB1"
                            Return WR.HTML
                        Case "VB2"
                            Return WR.PT
                        Case "VB3"
                            Return WR.RTF
                    End Select
                End If
            Next
        Catch oError As System.Exception
            MessageBox.Show(oError.Message)
        End Try
        WR = Nothing
        objInsp = Nothing
    End Function


    ''' <summary>
    ''' Maps each control ID to an embedded bitmap, with HAPPY for unlisted IDs: VB4 gets ENVELOPE
    ''' and VB5 gets HAPPY. MyAxHost then converts the bitmap to the IPictureDisp the ribbon
    ''' expects.
    ''' </summary>
    Public Function VB_GetImage(ByVal control As Office.IRibbonControl) As stdole.IPictureDisp
        Dim oHost As MyAxHost
        Dim oImg As Drawing.Bitmap
        Select Case control.Id
            Case "VB1"
                oImg = My.Resources.BALLOON
            Case "VB2"
                oImg = My.Resources.BELL
            Case "VB3"
                oImg = My.Resources.CUP
            Case "VB4"
                oImg = My.Resources.ENVELOPE
            Case "VB6"
                oImg = My.Resources.KEY
            Case Else
                oImg = My.Resources.HAPPY
        End Select

        oHost = New MyAxHost
        ' Assigning to the function name sets the return value.
        VB_GetImage = oHost.IPictureDispFromImage(oImg)

        oImg = Nothing
        oHost = Nothing
    End Function

    Public Function VB_GetVisible(ByVal control As Office.IRibbonControl) As Boolean
        Debug.Print("VB_GetVisible")
        Return True
    End Function


    ''' <summary>
    ''' Builds the label from the control ID, so VB3 gives Control_VB3; VB_GetSuperTip below
    ''' likewise gives Tip_VB3.
    ''' </summary>
    Public Function VB_GetLabel(ByVal control As Office.IRibbonControl) As String
        Debug.Print("VB_GetLabel")
        Return "Control_" & control.Id
    End Function

    Public Function VB_GetSuperTip(ByVal control As Office.IRibbonControl) As String
        Debug.Print("VB_GetSuperTip")
        Return "Tip_" & control.Id
    End Function

    ''' <summary>
    ''' The ribbon object can arrive after some wrappers already exist. Wrappers still lacking a
    ''' ribbon get it here, and NewInspector passes m_Ribbon to wrappers created later.
    ''' </summary>
    Public Sub Ribbon_OnLoad(ByVal Ribbon As Office.IRibbonUI)
        Debug.Print("Ribbon_OnLoad")
        m_Ribbon = Ribbon

        'Assign the ribbon object to the inspector wrapper object
        'which use this to set the state of the ribbon's check box controls
        Dim WR As InspWrap = Nothing
        For Each WR In g_colInspWrap
            If WR.Ribbon Is Nothing Then WR.Ribbon = m_Ribbon
        Next
        WR = Nothing
    End Sub

    ''' <summary>
    ''' Exposes the loaded ribbon to other code in the assembly; it is Nothing before Ribbon_OnLoad
    ''' and after TearDown.
    ''' </summary>
    Friend ReadOnly Property Ribbon() As IRibbonUI
        Get
            Return m_Ribbon
        End Get
    End Property

    'Private Methods
    Private Sub InitHandler()
        ' Fills g_objOL, g_objNS and g_OutlookVersion. m_blnInit becomes True only if every step
        ' succeeds; otherwise the error is shown and the add-in is torn down.
        Try
            g_objOL = m_objOutlook
            g_objNS = m_objOutlook.GetNamespace("MAPI")


            'Get Outlook version ( data returned as OfficeMajor.OfficeMinor.OfficeBuild )
            Dim strMajor As String = Microsoft.VisualBasic.Left$(m_objOutlook.Version, 2)
            Select Case strMajor
                Case "10"
                    g_OutlookVersion = OutlookVersion.XP
                Case "11"
                    g_OutlookVersion = OutlookVersion.Out2003
                Case "12"
                    g_OutlookVersion = OutlookVersion.Out2007
                Case Else
                    If Microsoft.VisualBasic.Left$(strMajor, 1) = "9" Then
                        g_OutlookVersion = OutlookVersion.Out2000
                    Else
                        g_OutlookVersion = OutlookVersion.Unknown
                    End If
            End Select
            m_blnInit = True
        Catch oError As System.Exception
            MessageBox.Show(oError.Message)
            If m_blnTeardown = False Then TearDown()
        End Try
    End Sub

    Private Sub TearDown()
        If m_blnTeardown = False Then
            Dim intCtr As Integer
            Try
                'Free collection of explorer wrappers
                If Not g_colExplWrap Is Nothing Then
                    intCtr = g_colExplWrap.Count
                    If intCtr > 0 Then
                        ' Removing from the highest index down keeps the remaining indexes valid;
                        ' with three wrappers it removes 3, then 2, then 1.
                        For intCtr = intCtr To 1 Step -1
                            g_colExplWrap.Remove(intCtr)
                        Next 'intCtr
                    End If
                    g_colExplWrap = Nothing
                End If

                'Free collection of inspector wrappers
                If Not g_colInspWrap Is Nothing Then
                    intCtr = g_colInspWrap.Count
                    If intCtr > 0 Then
                        For intCtr = intCtr To 1 Step -1
                            g_colInspWrap.Remove(intCtr)
                        Next 'intCtr
                    End If
                    g_colInspWrap = Nothing
                End If
            Catch oError As System.Exception
                MessageBox.Show(oError.Message)
            End Try

            'Free global objects
            If Not g_objNS Is Nothing Then g_objNS = Nothing
            If Not g_objOL Is Nothing Then g_objOL = Nothing


            Try
                'Free ref to the ribbon object
                m_Ribbon = Nothing

                'Free refs to the task pane factory and the custom task pane
                m_CTPFactory = Nothing
                ' Setting the WithEvents fields to Nothing also detaches their event handlers.
                CTP = Nothing

                m_FormRegion = Nothing

                'Free the external objects
                m_olExplorer = Nothing
                m_colExplorers = Nothing
                m_colInspectors = Nothing
                m_olInspector = Nothing

                m_objNS = Nothing
                m_objOutlook = Nothing

            Catch oError As System.Exception
                MessageBox.Show(oError.Message)
            End Try

            ' Set after both release blocks, even if either one reported an exception, so later
            ' Close or disconnection events skip TearDown.
            m_blnTeardown = True
            m_blnInit = False

            'Reclaim memory
            System.GC.Collect()
            ' Forces a collection and waits for finalizers, so the runtime wrappers for the
            ' released Outlook objects drop their COM references now instead of later.
            System.GC.WaitForPendingFinalizers()
        End If
    End Sub

    'Outlook Events
    Private Sub m_colExplorers_NewExplorer(ByVal Explorer As Outlook.Explorer) Handles m_colExplorers.NewExplorer
        ' Stores the newest explorer so that its Close event is the one handled.
        m_olExplorer = Explorer

        'Explorer may be first object that initializes
        If Not m_blnInit Then InitHandler()

        'Create an explorer wrapper if we are initialized
        If m_blnInit Then AddExpl(Explorer)
    End Sub

    ''' <summary>
    ''' Moves the watch to the active explorer. TearDown runs only if that lookup throws and no
    ''' inspector is open, which is taken to mean Outlook is closing.
    ''' </summary>
    Private Sub m_olExplorer_Close() Handles m_olExplorer.Close
        m_olExplorer = Nothing

        Try
            'See if another explorer is open (without creating one)
            m_olExplorer = m_objOutlook.ActiveExplorer()
        Catch oError As System.Exception
            'Close event occurs before outlook removes the explorer from 
            'the collection.  Therefore, explorercount=0 means the last explorer is closing
            'and inspectorcount=0 means no other windows are open
            Err.Clear()
            If m_objOutlook.Inspectors.Count = 0 Then
                'Outlook is closing
                If m_blnTeardown = False Then TearDown()

            End If
        End Try
    End Sub

    Private Sub m_colInspectors_NewInspector(ByVal Inspector As Outlook.Inspector) Handles m_colInspectors.NewInspector
        ' Notes are skipped entirely. Any other item's inspector becomes m_olInspector and goes to
        ' AddInsp with a new form region wrapper, the ribbon if it has loaded, and a task pane for
        ' mail items only.
        If Not TypeOf Inspector.CurrentItem Is Outlook.NoteItem Then
            m_olInspector = Inspector
            'Get a ref to the CTP for each inspector
            If TypeOf Inspector.CurrentItem Is MailItem Then
                CTP = m_CTPFactory.CreateCTP(CTP_PROGID, "Configure Settings", Inspector)
                ' The pane is placed on the right, then docking is locked. It stays hidden
                ' until the VB6 button is pressed.
                CTP.DockPosition = MsoCTPDockPosition.msoCTPDockPositionRight
                CTP.DockPositionRestrict = MsoCTPDockPositionRestrict.msoCTPDockPositionRestrictNoChange
                CTP.Visible = False
            Else
                ' Cleared so that a pane left over from an earlier mail window is not handed to
                ' this non-mail inspector.
                CTP = Nothing
            End If

            'Pass the form region object to the hander
            Dim oRegion As New TimeTravelFormRegionWrapper
            AddInsp(Inspector, CTP, oRegion, m_Ribbon)
            oRegion = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Moves the watch to the active inspector. If there is none and no explorer remains, TearDown
    ''' runs. An exception from the lookup is shown, and the Nothing check still follows.
    ''' </summary>
    Private Sub m_olInspector_Close() Handles m_olInspector.Close
        m_olInspector = Nothing

        Try
            'See if another inspector is open
            m_olInspector = m_objOutlook.ActiveInspector()
        Catch oError As System.Exception
            MessageBox.Show(oError.Message)
        End Try
        'Close event occurs before the inspector is removed from 
        'the collection. Therefore, if us=nothing and inspectorcount=0
        'and explorercount=0 then outlook must be closing
        If m_olInspector Is Nothing Then
            If m_objOutlook.Explorers.Count = 0 Then
                If m_blnTeardown = False Then TearDown()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Adds one page to a folder's properties dialog, captioned with the folder name; a folder
    ''' named Inbox gives VB Folder Inbox Property Page.
    ''' </summary>
    Private Sub m_objNS_OptionsPagesAdd(ByVal Pages As Outlook.PropertyPages, ByVal Folder As Outlook.MAPIFolder) Handles m_objNS.OptionsPagesAdd
        Dim strName As String
        Dim oPage As FolderPP = New FolderPP

        strName = "VB Folder " & Folder.Name & " Property Page"
        oPage.Caption = strName
        Pages.Add(oPage, strName)
        oPage = Nothing
    End Sub

    ''' <summary>
    ''' Adds one page with a fixed caption to Outlook's Options dialog.
    ''' </summary>
    Private Sub m_objOutlook_OptionsPagesAdd(ByVal Pages As Outlook.PropertyPages) Handles m_objOutlook.OptionsPagesAdd
        Dim strName As String
        Dim oPage As ToolsOptionsPP = New ToolsOptionsPP

        strName = "VB Outlook Property Page"
        oPage.Caption = strName
        Pages.Add(oPage, strName)
        oPage = Nothing
    End Sub

    ''' <summary>
    ''' Other programs can reach this through the COMAddIn.Object that OnConnection sets to this
    ''' instance.
    ''' </summary>
    Public Sub CalledFromOutside()
        MessageBox.Show("This is a test of an outside call to the COM addin")
    End Sub

    ''' <summary>
    ''' WithEvents on CTP hooks these handlers only to the pane currently held in that field.
    ''' </summary>
    Private Sub CTP_DockPositionStateChange(ByVal CustomTaskPaneInst As Microsoft.Office.Core.CustomTaskPane) Handles CTP.DockPositionStateChange

    End Sub
    Private Sub CTP_VisibleStateChange(ByVal CustomTaskPaneInst As Microsoft.Office.Core.CustomTaskPane) Handles CTP.VisibleStateChange

    End Sub
End Class
''' <summary>
''' Derives from AxHost to reach its protected shared GetIPictureDispFromPicture, which turns a .NET
''' image into the OLE picture type returned by ribbon image callbacks.
''' </summary>
Public Class MyAxHost
    Inherits AxHost

    Public Sub New()
        ' AxHost's constructor requires a class ID string, so one is passed to the base.
        MyBase.New("{59EE46BA-677D-4d20-BF10-8D8067CB8B33}")
        'constructor does not currently need to do anything.

    End Sub
    Public Function IPictureDispFromImage(ByVal Image As System.Drawing.Image) As stdole.IPictureDisp
        Return CType(AxHost.GetIPictureDispFromPicture(Image), stdole.IPictureDisp)
    End Function

End Class
