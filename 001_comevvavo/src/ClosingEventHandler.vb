Public Delegate Sub ClosingEventHandler()
