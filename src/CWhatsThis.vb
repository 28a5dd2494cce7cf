' Holds shared what's-this help state: a private HelpProvider plus a public control and form that
' any code may set.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms

Namespace ClassLibrary1
<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
Public Class CWhatsThis

    Shared gWhatsThisHelpProvider As Windows.Forms.HelpProvider
    Public Shared gWhatsThisControl As Windows.Forms.Control
    Public Shared gWhatsThisForm As Form

End Class
End Namespace
