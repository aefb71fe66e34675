''' <summary>
''' COM-visible class registered under the ProgId that Connect passes to CreateCTP.
''' </summary>
<System.Runtime.InteropServices.ProgId("VBAddinTemplate.EmailTaskPane"), System.Runtime.InteropServices.ComVisible(True)> _
Public Class CustomTaskPane

End Class
