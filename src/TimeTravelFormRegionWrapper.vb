Imports Microsoft.Office.Interop

''' <summary>
''' Holds the TimeTravel form region of one item window, handed on by Connect.BeforeFormRegionShow.
''' </summary>
Public Class TimeTravelFormRegionWrapper
    Private m_FormRegion As Outlook.FormRegion

    Public Sub Init(ByVal FormRegion As Outlook.FormRegion)
        m_FormRegion = FormRegion
    End Sub

    Public ReadOnly Property FormRegion() As Outlook.FormRegion
        Get
            Return m_FormRegion
        End Get
    End Property
End Class
