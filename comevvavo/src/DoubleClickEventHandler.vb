''' <summary>
''' Delegate type for double-click notifications, taking no arguments and returning nothing.
''' </summary>
Public Delegate Sub DoubleClickEventHandler()
