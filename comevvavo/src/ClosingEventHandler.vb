''' <summary>
''' Delegate type for closing notifications, taking no arguments and returning nothing.
''' </summary>
Public Delegate Sub ClosingEventHandler()
