Option Strict Off
Option Explicit On

Namespace My
    
    Partial Friend Class MyApplication
    End Class
End Namespace
