Imports Microsoft.Office.Core
Imports Xunit

''' <summary>CommandBarsMaker's rules, on the command bars of an explorer window.</summary>
Public Class CommandBarsMakerTests
    Private ReadOnly m_objMaker As New CommandBarsMaker
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test works on the command bars of a new
    ''' Outlook explorer window.
    ''' </summary>
    Private ReadOnly m_objBars As CommandBars = New Microsoft.Office.Interop.Outlook.Application().Explorers.Add().CommandBars

    <Fact>
    Public Sub NewBarDeletesEveryBarOfTheSameName()
        m_objBars.Add("Tools")
        m_objBars.Add("Mine")
        m_objBars.Add("Mine")
        ' Both bars named Mine are removed while Tools stays, so three bars become two; the last
        ' two arguments come back as Visible True and Enabled False.
        Dim bar As CommandBar = m_objMaker.NewBar(m_objBars, "Mine", True, False)
        Assert.Equal(2, m_objBars.Count)
        Assert.Equal("Tools", m_objBars(1).Name)
        Assert.Same(bar, m_objBars(2))
        Assert.True(bar.Visible)
        Assert.False(bar.Enabled)
    End Sub

    <Fact>
    Public Sub ControlsWithTheSameTagAreReplaced()
        Dim bar As CommandBar = m_objBars.Add("Mine")
        ' The second pass reuses the tags M, B and C, so each of its controls replaces the one
        ' made by the first pass.
        For i As Integer = 1 To 2
            m_objMaker.NewMenu(bar, "Menu" & i, "M", True, "A.B", False, "", True)
            m_objMaker.NewButton(bar, "Button" & i, "B", True, "A.B", MsoButtonStyle.msoButtonCaption, False, "", True)
            m_objMaker.NewComboBox(bar, "Combo" & i, "C", True, "A.B", MsoComboStyle.msoComboNormal, False, "", True)
        Next
        ' Office collections start at index 1, hence Range(1, Count).
        Assert.Equal({"Menu2", "Button2", "Combo2"}, Enumerable.Range(1, bar.Controls.Count).Select(Function(i) bar.Controls(i).Caption).ToArray())
    End Sub

    <Fact>
    Public Sub NewMenuWithANothingTagReturnsNothing()
        Dim bar As CommandBar = m_objBars.Add("Mine")
        ' With a Nothing tag, NewMenu returns Nothing instead of a menu.
        Assert.Null(m_objMaker.NewMenu(bar, "Menu", Nothing, True, "A.B", False, "", True))
    End Sub

    <Fact>
    Public Sub OnlyNewComboBoxWrapsTheProgID()
        Dim bar As CommandBar = m_objBars.Add("Mine")
        Assert.Equal("A.B", m_objMaker.NewButton(bar, "Button", "B", True, "A.B", MsoButtonStyle.msoButtonCaption, False, "", True).OnAction)
        ' The same ProgID stays bare on the button but becomes <!A.B> on the combo box.
        Assert.Equal("<!A.B>", m_objMaker.NewComboBox(bar, "Combo", "C", True, "A.B", MsoComboStyle.msoComboNormal, False, "", True).OnAction)
    End Sub
End Class
