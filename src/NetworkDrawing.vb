Option Strict Off
Option Explicit On
Partial Public Class Network
    Inherits System.Windows.Forms.Form

End Class
