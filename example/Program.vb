' Plays Outlook for the add-in, on the stand-in in stubs/, and prints what each step gives.
Imports Microsoft.Office.Interop

Module Program
    Sub Main()
        Dim app As New Outlook.Application
        Dim expl As Outlook.Explorer = app.Explorers.Add()
        ' Loading connects the add-in and registers the TimeTravel form region name for it; the
        ' explorer opened just before is expected to get the add-in's toolbar.
        Dim addIn As Microsoft.Office.Core.COMAddIn = app.LoadAddIn("VBAddinTemplate.Connect", "TimeTravel")
        Console.WriteLine("Loaded " & addIn.ProgId & ", Object set: " & (addIn.Object IsNot Nothing))
        Dim bar As Microsoft.Office.Core.CommandBar = expl.CommandBars(1)
        Console.WriteLine("Toolbar '" & bar.Name & "':")
        For i As Integer = 1 To bar.Controls.Count
            ' Each OnAction reads "<!" & ProgID & ">", which sends the control's clicks to this
            ' add-in.
            Console.WriteLine("  " & bar.Controls(i).Type.ToString() & " '" & bar.Controls(i).Caption & "' OnAction " & bar.Controls(i).OnAction)
        Next

        Dim mail As New Outlook.MailItem
        ' Opening a mail window raises NewInspector and then builds the compose ribbon, so
        ' addIn.Ribbon can only be read from here on.
        Dim insp As Outlook.Inspector = app.Inspectors.Add(mail)
        Dim ribbon As Microsoft.Office.Core.RibbonUI = addIn.Ribbon
        Console.WriteLine("New mail, ribbon group:")
        For Each id As String In {"VB1", "VB2", "VB3", "VB6"}
            Console.Write("  " & id & ": " & CStr(ribbon.Ask(id, "getLabel", insp)))
            ' VB6 is a plain button with no getPressed attribute, so only the three body-format
            ' toggles are asked.
            If id <> "VB6" Then Console.Write(", pressed " & CStr(ribbon.Ask(id, "getPressed", insp)))
            Console.WriteLine()
        Next
        ' A toggle click passes the negated getPressed to onAction, so VB2 goes to True, the body
        ' becomes plain text and the line reads False/True/False.
        ribbon.Click("VB2", insp)
        Console.WriteLine("Clicked VB2: body format " & mail.BodyFormat.ToString() & ", pressed VB1/VB2/VB3 " & _
            CStr(ribbon.Ask("VB1", "getPressed", insp)) & "/" & CStr(ribbon.Ask("VB2", "getPressed", insp)) & "/" & CStr(ribbon.Ask("VB3", "getPressed", insp)))
        ribbon.Click("VB6", insp)
        For Each wrapper As VBAddinTemplate.InspWrap In VBAddinTemplate.g_colInspWrap
            If wrapper.Inspector Is insp Then Console.WriteLine("Clicked VB6: task pane shown " & wrapper.TaskPane.Visible.ToString())
        Next

        For Each title As String In app.ShowOptions().Titles
            Console.WriteLine("Options page: " & title)
        Next
        For Each title As String In app.GetNamespace("MAPI").ShowFolderProperties(New Outlook.MAPIFolder With {.Name = "Inbox"}).Titles
            Console.WriteLine("Folder page: " & title)
        Next

        ' Closing raises Close, which takes this window's wrapper out of g_colInspWrap; Quit then
        ' disconnects the add-in, and both collections are expected to be Nothing.
        insp.CloseWindow()
        app.Quit()
        Console.WriteLine("Closed the mail and quit, add-in released its windows: " & _
            (VBAddinTemplate.g_colExplWrap Is Nothing AndAlso VBAddinTemplate.g_colInspWrap Is Nothing).ToString())
    End Sub
End Module
