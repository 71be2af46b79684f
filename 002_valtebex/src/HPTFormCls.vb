Option Strict Off
Option Explicit On

''' <summary>
''' Declares no members; template records and constants live in HPTCode.
''' </summary>
Public Class HPTFormCls
End Class
