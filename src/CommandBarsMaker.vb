' Builds Office command bars and their controls (popup menus, buttons and combo boxes) through the
' Office Core interop. Each factory first removes any existing item with the same bar name or
' control tag, so calling it again replaces the item instead of duplicating it. A caller typically
' gets a bar from NewBar and passes it to the control methods, which add their controls as
' temporary. NewBar and NewMenu turn any error into a Nothing result. NewButton and NewComboBox
' only log errors from the lookup, so a failing Add reaches the caller.
Imports office = Microsoft.Office.Core
Imports VB = Microsoft.Vbe.Interop

Public Class CommandBarsMaker

#Region "New CommandBar"
    Public Function NewBar(ByVal Bars As office.CommandBars, _
                ByVal barName As String, ByVal Show As Boolean, ByVal Enabled As Boolean) As office.CommandBar

        Dim CB1 As office.CommandBar = Nothing
        Try
            ' Walks backwards because Delete shifts later indexes: with Count = 3, deleting item 3
            ' leaves items 1 and 2 where they were. Every bar with the given name is removed, not
            ' just the first.
            For i As Integer = Bars.Count To 1 Step -1
                CB1 = Bars(i)
                If CB1.Name = barName Then
                    CB1.Delete()
                End If
            Next
            ' The fourth argument marks the bar as temporary.
            CB1 = Bars.Add(barName, , , True)
            If CB1 IsNot Nothing Then
                CB1.Enabled = Enabled
                CB1.Visible = Show
            End If
        Catch
            ' Any exception, whether from the loop, Add or a property set, makes the result
            ' Nothing.
            CB1 = Nothing
        End Try
        Return CB1
    End Function
#End Region

#Region "New Menu"
    Public Function NewMenu(ByVal Bar As office.CommandBar, _
            ByVal popName As String, ByVal Tag As Object, _
            ByVal Show As Boolean, ByVal ProgID As String, _
            ByVal ShowDivider As Boolean, ByVal TipText As String, ByVal Enabled As Boolean) As office.CommandBarPopup

        Dim Sel1 As office.CommandBarPopup = Nothing

        Try

            ' The fifth argument makes the search recursive, so a popup with this tag nested under
            ' other controls is found too. Only the first match is removed.
            Sel1 = TryCast(Bar.FindControl(office.MsoControlType.msoControlPopup, , Tag, , True), office.CommandBarPopup)

            If Sel1 IsNot Nothing Then
                Sel1.Delete(False)
                Sel1 = Nothing
            End If

            ' The fifth argument adds the popup as temporary.
            Sel1 = TryCast(Bar.Controls.Add(office.MsoControlType.msoControlPopup, , , , True), office.CommandBarPopup)

            If Sel1 IsNot Nothing Then
                With Sel1
                    ' A Nothing Tag throws here; the new popup is deleted and the method returns Nothing.
                    .Tag = Tag.ToString
                    .Caption = popName
                    .Visible = Show
                    .Enabled = Enabled
                    .BeginGroup = ShowDivider
                    .OnAction = ProgID
                    .TooltipText = TipText

                End With
            End If
        Catch
            If Sel1 IsNot Nothing Then Sel1.Delete(False)
            Sel1 = Nothing
        End Try

        Return Sel1

    End Function
#End Region

#Region "New Button"
    Public Function NewButton(ByVal Bar As office.CommandBar, _
            ByVal buttonName As String, ByVal Tag As String, _
            ByVal Show As Boolean, ByVal ProgID As String, _
            ByVal Style As office.MsoButtonStyle, _
           ByVal ShowDivider As Boolean, ByVal TipText As String, _
           ByVal Enabled As Boolean) As office.CommandBarButton

        Dim Sel2 As office.CommandBarButton = Nothing

        Try

            ' The search has no type filter, so it matches any control with this tag. If that
            ' control is not a button, TryCast gives Nothing and the control is left in place.
            Sel2 = TryCast(Bar.FindControl(, , Tag, , True), office.CommandBarButton)

            If Sel2 IsNot Nothing Then
                Sel2.Delete(False)
            End If

        Catch ex As Exception
            ' A failed lookup or delete is only logged, and creation still goes ahead.
            System.Diagnostics.Debug.WriteLine(ex.Message)

        End Try
        ' This call sits outside the Try, so an exception here propagates to the caller.
        Sel2 = TryCast(Bar.Controls.Add(office.MsoControlType.msoControlButton, , , , True), office.CommandBarButton)

        If Sel2 IsNot Nothing Then
            With Sel2
                .Caption = buttonName
                .Visible = Show
                .Enabled = Enabled
                .Style = Style
                .BeginGroup = ShowDivider
                .Tag = Tag
                .OnAction = ProgID
                .TooltipText = TipText
            End With
        End If

        Return Sel2

    End Function
#End Region

#Region "New ComboBox"
    Public Function NewComboBox(ByVal Bar As office.CommandBar, ByVal comboName As String, ByVal Tag As String, ByVal Show As Boolean, ByVal ProgID As String, ByVal Style As office.MsoComboStyle, ByVal ShowDivider As Boolean, ByVal TipText As String, ByVal Enabled As Boolean) As office.CommandBarComboBox

        Dim Sel2 As office.CommandBarComboBox = Nothing

        Try

            ' As in NewButton, a matching control that is not a combo box is left undeleted.
            Sel2 = TryCast(Bar.FindControl(, , Tag, , True), office.CommandBarComboBox)

            If Sel2 IsNot Nothing Then
                Sel2.Delete(False)
            End If

        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine(ex.Message)

        End Try
        Sel2 = TryCast(Bar.Controls.Add(office.MsoControlType.msoControlComboBox, , , , True), office.CommandBarComboBox)

        If Sel2 IsNot Nothing Then
            With Sel2
                .Caption = comboName
                .Visible = Show
                .Enabled = Enabled
                .Style = Style
                .BeginGroup = ShowDivider
                .Tag = Tag
                ' Unlike NewButton and NewMenu, the combo box wraps the value in angle brackets
                ' with an exclamation mark, the form Office uses to name a COM add-in by ProgID.
                ' For example, "X.Y" becomes "<!X.Y>".
                .OnAction = "<!" & ProgID & ">"
                .TooltipText = TipText

            End With
        End If

        Return Sel2

    End Function
#End Region


End Class
