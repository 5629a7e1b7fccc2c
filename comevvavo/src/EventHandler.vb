''' <summary>
''' Delegate type that takes no arguments and returns nothing, declared as
''' FillterAddingEventHandler.
''' </summary>
Public Delegate Sub FillterAddingEventHandler()
