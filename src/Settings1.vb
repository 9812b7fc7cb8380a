Option Strict On
Option Explicit On


Partial Friend NotInheritable Class Settings
End Class
