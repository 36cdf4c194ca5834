Option Strict On
Option Explicit On


Partial Public Class UploadList
End Class
