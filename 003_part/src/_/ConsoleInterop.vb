Namespace 쬶
''' <summary>The Windows console control events that a handler routine is given.</summary>
Public Enum p
    CTRL_C_EVENT = 0
    CTRL_BREAK_EVENT = 1
    CTRL_CLOSE_EVENT = 2
    CTRL_LOGOFF_EVENT = 5
    CTRL_SHUTDOWN_EVENT = 6
End Enum

''' <summary>A console control handler routine.</summary>
Public Delegate Function q(ByVal ctrlType As UInteger) As Boolean
End Namespace
