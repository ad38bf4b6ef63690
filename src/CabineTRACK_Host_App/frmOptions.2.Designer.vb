Namespace CabineTRACK_Host_App
Partial Class frmOptions
    Inherits System.Windows.Forms.Form

End Class
End Namespace
