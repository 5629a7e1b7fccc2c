Public Delegate Sub DoubleClickEventHandler()
