'------------------------------------------------------------------------------
' Strongly typed access to the resources in Resources.resx, in the form the resource designer
' writes it.
'------------------------------------------------------------------------------


Namespace My.Resources

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("VBAddinTemplate.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property CustomRibbon() As String
            Get
                Return ResourceManager.GetString("CustomRibbon")
            End Get
        End Property

        Friend ReadOnly Property TimeTravel() As Byte()
            Get
                Return CType(ResourceManager.GetObject("TimeTravel"), Byte())
            End Get
        End Property

        Friend ReadOnly Property BALLOON() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("BALLOON"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property BELL() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("BELL"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CUP() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CUP"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ENVELOPE() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ENVELOPE"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property KEY() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("KEY"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HAPPY() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HAPPY"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
