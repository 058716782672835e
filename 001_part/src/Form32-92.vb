' The record windows of the other drill modules are the same window as Form12, each under its own
' name, so every drill keeps its own record.
Public Class Form32 : Inherits Form12 : End Class
Public Class Form42 : Inherits Form12 : End Class
Public Class Form52 : Inherits Form12 : End Class
Public Class Form62 : Inherits Form12 : End Class
Public Class Form72 : Inherits Form12 : End Class
Public Class Form82 : Inherits Form12 : End Class
Public Class Form92 : Inherits Form12 : End Class
