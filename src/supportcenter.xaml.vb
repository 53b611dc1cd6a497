Partial Public Class supportcenter

End Class
