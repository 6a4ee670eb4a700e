' Stand-in for "CYBELIO Server Client.exe", the backup service's client that the program starts
' (CYBELIOBackupfrm.shellServiceClientInterface) to restore a database, with the system left locked
' or unlocked. This program reports the host, catalog and action it was handed, and exits.
Module Program
    Function Main(args As String()) As Integer
        Report("CYBELIO Server Client started with: " & String.Join(" ", args))
        Dim sw = Switches(args)
        Dim host = "", catalog = "", action = "", product = "", locked = "", cloud = ""
        sw.TryGetValue("Host", host)
        sw.TryGetValue("Catalog", catalog)
        sw.TryGetValue("Action", action)
        sw.TryGetValue("Product", product)
        sw.TryGetValue("Locked", locked)
        sw.TryGetValue("Cloud", cloud)
        Dim what = If(action = "1", "restore database", "action " & action)
        Report($"Asked to {what} '{catalog}' on '{host}' for product {product}; system {If(locked = "1", "stays locked", "unlocked")}; {If(cloud = "1", "cloud", "local")} install.")
        Return If(host = "" OrElse catalog = "", 1, 0)
    End Function
End Module
