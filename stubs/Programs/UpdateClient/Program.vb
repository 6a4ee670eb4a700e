' Stand-in for UpdateClient.exe, the maker's update client, which the program starts (UpdateClass)
' to download and install the newest build. No update service can be reached here: this program
' reports the product, institution and shared folder it was handed, and exits.
Module Program
    Function Main(args As String()) As Integer
        Report("UpdateClient started with: " & String.Join(" ", args))
        Dim sw = Switches(args)
        Dim product = "", institution = "", sharedPath = ""
        sw.TryGetValue("ProductId", product)
        sw.TryGetValue("InstitutionCode", institution)
        sw.TryGetValue("TrendsSharedPath", sharedPath)
        If product = "" OrElse institution = "" Then
            Report("Asked to update, but product or institution is missing.")
            Return 1
        End If
        Report($"Asked to update product {product} for institution {institution}, shared folder '{sharedPath}'.")
        Return 0
    End Function
End Module
