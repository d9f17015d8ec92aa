Partial Public Class CustomizeMatrixLayoutUICommand
    Inherits UICommandWithIcon

End Class
