Imports System.Data
Imports System.Net.Mail

Namespace WatchIt
Partial Public Class WatchIt
    Inherits Form

End Class
End Namespace
