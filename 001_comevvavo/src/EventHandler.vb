Public Delegate Sub FillterAddingEventHandler()
