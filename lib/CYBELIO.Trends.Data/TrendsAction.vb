Namespace CYBELIO.Trends.Data
    ''' <summary>
    ''' What a support unlock code asks the program to do at sign-in (GlobalVars.ImmediateAction).
    ''' Codes 1 to 25 come from the code itself; 3 to 5 belonged to the retired services. A valid
    ''' manual override gives 99.
    ''' </summary>
    Public Enum TrendsAction As Short
        NONE = 0
        NIGHTLYUPDATE = 1
        INTENTIONALBACKUP = 2
        INTENTIONALRESTORE = 6
        SYSTEMUNLOCK = 7
        PROCESSINSTEADOFSERVICE = 8
        SPLITTERRESULT = 9
        DBINTEGRITYCHECK = 99
    End Enum
End Namespace
