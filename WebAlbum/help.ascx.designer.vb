Option Strict On
Option Explicit On

Partial Public Class help
End Class
