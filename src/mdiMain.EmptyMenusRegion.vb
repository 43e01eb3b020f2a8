Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Net.Http

Partial Friend Class mdiMain
    Inherits Form

#Region "Menus+"

#End Region

End Class
