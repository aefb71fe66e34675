Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The add-in's jobs, each driven through Connect as the stand-in host loads it. The add-in keeps
''' its state in module globals, so the tests run one at a time and each quits its Outlook.
''' </summary>
Public Class AddinTests
    Implements IDisposable

    Private ReadOnly m_objApp As New Outlook.Application
    Private m_objAddIn As COMAddIn

    ''' <summary>
    ''' With WithExplorer set to False, the add-in connects with no window open.
    ''' </summary>
    Private Sub Load(Optional ByVal WithExplorer As Boolean = True)
        If WithExplorer Then m_objApp.Explorers.Add()
        m_objAddIn = m_objApp.LoadAddIn("VBAddinTemplate.Connect", "TimeTravel")
    End Sub

    ''' <summary>
    ''' Opening a mail raises NewInspector and builds the compose ribbon and form region, and the
    ''' add-in is expected to wrap the window.
    ''' </summary>
    Private Function OpenMail(Optional ByVal Mail As Outlook.MailItem = Nothing) As Outlook.Inspector
        Return m_objApp.Inspectors.Add(If(Mail, New Outlook.MailItem))
    End Function

    ''' <summary>
    ''' Single fails the test when the window has no wrapper or has more than one.
    ''' </summary>
    Private Shared Function Wrapper(ByVal Inspector As Outlook.Inspector) As InspWrap
        Return g_colInspWrap.Cast(Of InspWrap)().Single(Function(w) w.Inspector Is Inspector)
    End Function

    ''' <summary>
    ''' Reads the three body-format toggles in order; a new HTML mail gives "True,False,False".
    ''' </summary>
    Private Function Pressed(ByVal Inspector As Outlook.Inspector) As String
        Return String.Join(",", {"VB1", "VB2", "VB3"}.Select(Function(id) CStr(m_objAddIn.Ribbon.Ask(id, "getPressed", Inspector))))
    End Function

    ''' <summary>
    ''' Quitting after every test disconnects the add-in, so the next test's Load starts from a
    ''' torn-down state.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        m_objApp.Quit()
    End Sub

    <Fact>
    Public Sub LoadsWithAnExplorerOpen()
        Load()
        Assert.Equal("VBAddinTemplate.Connect", g_strProgID)
        Assert.IsType(Of Connect)(m_objAddIn.Object)
        Assert.Equal(OutlookVersion.Out2007, g_OutlookVersion)
        Assert.Same(m_objApp, g_objOL)
        ' Only the explorer opened before loading exists, so exactly one wrapper is expected.
        Assert.Equal(1, g_colExplWrap.Count)
        OpenMail()
        Assert.Equal(1, g_colInspWrap.Count)
    End Sub

    <Theory>
    <InlineData("9.0.0.2711", OutlookVersion.Out2000)>
    <InlineData("10.0.2627", OutlookVersion.XP)>
    <InlineData("11.0.5510", OutlookVersion.Out2003)>
    <InlineData("14.0.4760", OutlookVersion.Unknown)>
    Public Sub ReadsTheOutlookVersion(ByVal Version As String, ByVal Expected As OutlookVersion)
        m_objApp.Version = Version
        Load()
        Assert.Equal(Expected, g_OutlookVersion)
    End Sub

    <Fact>
    Public Sub AnInstanceThatIsNotACOMAddInTearsDown()
        ' A fresh collection lets the final Null assertion show that teardown ran, rather than
        ' that no collection was ever made.
        g_colExplWrap = New Collection
        Dim objConnect As New Connect
        ' A plain Object takes the place of the COMAddIn record, so OnConnection is expected to
        ' tear down.
        objConnect.OnConnection(m_objApp, Extensibility.ext_ConnectMode.ext_cm_Startup, New Object, New Object() {})
        ' An explorer opened after the failed connection must not be wrapped, because AddExpl
        ' would have made the collection again.
        m_objApp.Explorers.Add()
        Assert.Null(g_colExplWrap)
    End Sub

    <Fact>
    Public Sub WindowsOpenedWithNoExplorerAtStartupAreWrapped()
        Load(False)
        Dim first As Outlook.Inspector = OpenMail()
        Assert.Same(first, Wrapper(first).Inspector)
        ' The count is taken first, because the collection may be Nothing or may already hold a
        ' wrapper at this point.
        Dim intBefore As Integer = If(g_colExplWrap Is Nothing, 0, g_colExplWrap.Count)
        m_objApp.Explorers.Add()
        Assert.Equal(intBefore + 1, g_colExplWrap.Count)
        Dim insp As Outlook.Inspector = OpenMail()
        Assert.Same(insp, Wrapper(insp).Inspector)
    End Sub

    <Fact>
    Public Sub BuildsTheExplorerToolbar()
        Load()
        Dim bars As CommandBars = m_objApp.Explorers.Item(1).CommandBars
        Assert.Equal(1, bars.Count)
        Dim controls As CommandBarControls = bars(1).Controls
        ' Popup, button and combo box, in the order the toolbar builds them; all three, the combo
        ' box included, must carry the same OnAction.
        Assert.Equal({MsoControlType.msoControlPopup, MsoControlType.msoControlButton, MsoControlType.msoControlComboBox}, _
            Enumerable.Range(1, controls.Count).Select(Function(i) controls(i).Type).ToArray())
        For i As Integer = 1 To controls.Count
            Assert.Equal("<!VBAddinTemplate.Connect>", controls(i).OnAction)
        Next
    End Sub

    <Fact>
    Public Sub WrapsEveryItemWindowButANote()
        Load()
        Dim mail As Outlook.Inspector = OpenMail(New Outlook.MailItem With {.BodyFormat = Outlook.OlBodyFormat.olFormatPlain})
        ' A note window gets no wrapper, while an item of any other type does, which gives two.
        m_objApp.Inspectors.Add(New Outlook.NoteItem)
        Dim other As Outlook.Inspector = m_objApp.Inspectors.Add(New Object)
        Assert.Equal(2, g_colInspWrap.Count)
        Dim pane As Microsoft.Office.Core.CustomTaskPane = Wrapper(mail).TaskPane
        Assert.IsType(Of CustomTaskPane)(pane.ContentControl)
        Assert.Equal(MsoCTPDockPosition.msoCTPDockPositionRight, pane.DockPosition)
        Assert.Equal(MsoCTPDockPositionRestrict.msoCTPDockPositionRestrictNoChange, pane.DockPositionRestrict)
        Assert.False(pane.Visible)
        ' The toggles follow the plain-text format the mail was given before its window opened.
        Assert.Equal("False,True,False", Pressed(mail))
        Assert.Null(Wrapper(other).TaskPane)
    End Sub

    <Fact>
    Public Sub GivesRibbonXmlForMailComposeOnly()
        Load()
        Dim objConnect As Connect = DirectCast(m_objAddIn.Object, Connect)
        Assert.Contains("onLoad=""Ribbon_OnLoad""", objConnect.GetCustomUI("Microsoft.Outlook.Mail.Compose"))
        ' Any other ribbon ID gets an empty string, which the host takes as no custom UI.
        Assert.Equal("", objConnect.GetCustomUI("Microsoft.Outlook.Mail.Read"))
    End Sub

    <Fact>
    Public Sub HandsTheRibbonToEarlierAndLaterWrappers()
        Load()
        Dim first As Outlook.Inspector = OpenMail()
        Dim second As Outlook.Inspector = OpenMail()
        ' The host asks for the ribbon only once per add-in, yet both wrappers must hold that one
        ' object.
        Assert.NotNull(m_objAddIn.Ribbon)
        Assert.Same(m_objAddIn.Ribbon, Wrapper(first).Ribbon)
        Assert.Same(m_objAddIn.Ribbon, Wrapper(second).Ribbon)
    End Sub

    <Fact>
    Public Sub BodyFormatTogglesActAsARadioGroup()
        Load()
        Dim mail As New Outlook.MailItem
        Dim insp As Outlook.Inspector = OpenMail(mail)
        Assert.Equal("True,False,False", Pressed(insp))
        m_objAddIn.Ribbon.Click("VB2", insp)
        Assert.Equal(Outlook.OlBodyFormat.olFormatPlain, mail.BodyFormat)
        Assert.Equal("False,True,False", Pressed(insp))
        ' Cleared so that the assertion below sees only what the VB3 click invalidated.
        m_objAddIn.Ribbon.Invalidated.Clear()
        m_objAddIn.Ribbon.Click("VB3", insp)
        Assert.Equal(Outlook.OlBodyFormat.olFormatRichText, mail.BodyFormat)
        Assert.Equal("False,False,True", Pressed(insp))
        ' Distinct tolerates the same control being invalidated more than once.
        Assert.Equal({"VB1", "VB2", "VB3"}, m_objAddIn.Ribbon.Invalidated.Distinct())
    End Sub

    <Fact>
    Public Sub BodyFormatChangedElsewhereKeepsTogglesInStep()
        Load()
        Dim mail As New Outlook.MailItem
        Dim insp As Outlook.Inspector = OpenMail(mail)
        ' Set on the mail itself and not through the ribbon, so PropertyChange alone must update
        ' the flags.
        mail.BodyFormat = Outlook.OlBodyFormat.olFormatRichText
        Assert.Equal("False,False,True", Pressed(insp))
        ' No Distinct here: exactly these three invalidations are expected, in this order, once
        ' each.
        Assert.Equal({"VB1", "VB2", "VB3"}, m_objAddIn.Ribbon.Invalidated)
    End Sub

    <Fact>
    Public Sub TaskPaneButtonShowsOnlyThatWindowsPane()
        Load()
        Dim first As Outlook.Inspector = OpenMail()
        Dim second As Outlook.Inspector = OpenMail()
        ' VB6 acts on the window passed as the control's context, so only the second window's pane
        ' is shown.
        m_objAddIn.Ribbon.Click("VB6", second)
        Assert.False(Wrapper(first).TaskPane.Visible)
        Assert.True(Wrapper(second).TaskPane.Visible)
        ' A click in the first window shows its pane, and the second window's pane is expected to
        ' be hidden again.
        m_objAddIn.Ribbon.Click("VB6", first)
        Assert.True(Wrapper(first).TaskPane.Visible)
        Assert.False(Wrapper(second).TaskPane.Visible)
    End Sub

    <Fact>
    Public Sub AnswersLabelsSupertipsAndVisibility()
        Load()
        Dim insp As Outlook.Inspector = OpenMail()
        Assert.Equal("Control_VB6", m_objAddIn.Ribbon.Ask("VB6", "getLabel", insp))
        Assert.Equal("Tip_VB4", m_objAddIn.Ribbon.Ask("VB4", "getSupertip", insp))
        Assert.Equal(True, m_objAddIn.Ribbon.Ask("VB1", "getVisible", insp))
    End Sub

    <Fact>
    Public Sub ShowsTheTimeTravelRegionInItsWindow()
        Load()
        Dim insp As Outlook.Inspector = OpenMail()
        ' The region handed to BeforeFormRegionShow must belong to this window.
        Assert.Same(insp, Wrapper(insp).Region.FormRegion.Inspector)
        Dim objConnect As Connect = DirectCast(m_objAddIn.Object, Connect)
        ' A name other than TimeTravel gets Nothing, so the host shows no region for it.
        Assert.Null(objConnect.GetFormRegionStorage("Other", Nothing, 0, Outlook.OlFormRegionMode.olFormRegionCompose, Outlook.OlFormRegionSize.olFormRegionTypeAdjoining))
    End Sub

    <Fact>
    Public Sub AddsTheToolsOptionsPage()
        Load()
        Dim pages As Outlook.PropertyPages = m_objApp.ShowOptions()
        Assert.Equal({"VB Outlook Property Page"}, pages.Titles)
        Assert.Equal("VB Outlook Property Page", Assert.IsType(Of ToolsOptionsPP)(pages.Pages(0)).Caption)
    End Sub

    <Fact>
    Public Sub AddsTheFolderPropertiesPage()
        Load()
        ' The folder's name is expected inside the page title.
        Dim pages As Outlook.PropertyPages = m_objApp.GetNamespace("MAPI").ShowFolderProperties(New Outlook.MAPIFolder With {.Name = "Inbox"})
        Assert.Equal({"VB Folder Inbox Property Page"}, pages.Titles)
        Assert.Equal("VB Folder Inbox Property Page", Assert.IsType(Of FolderPP)(pages.Pages(0)).Caption)
    End Sub

    <Fact>
    Public Sub ClosedWindowsLeaveTheirCollections()
        Load()
        Dim insp As Outlook.Inspector = OpenMail()
        insp.CloseWindow()
        ' Close events take each wrapper out, which leaves the collections empty rather than
        ' Nothing.
        Assert.Equal(0, g_colInspWrap.Count)
        m_objApp.Explorers.Item(1).CloseWindow()
        Assert.Equal(0, g_colExplWrap.Count)
    End Sub

    <Fact>
    Public Sub ShutdownReleasesEverythingAndAReconnectWorks()
        Load()
        OpenMail()
        ' Quit runs here and again in Dispose; the second call disconnects only the add-in loaded
        ' below.
        m_objApp.Quit()
        Assert.Null(g_colExplWrap)
        Assert.Null(g_colInspWrap)
        Assert.Null(g_objOL)
        ' The explorer from the first Load stays open through Quit, and after reconnecting it is
        ' expected to be wrapped again, which gives a count of 1.
        Load(False)
        OpenMail()
        Assert.Equal(1, g_colExplWrap.Count)
        Assert.Equal(1, g_colInspWrap.Count)
    End Sub
End Class
