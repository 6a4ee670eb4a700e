Imports System.Runtime.CompilerServices
Imports Serilog

''' <summary>
''' In the global namespace, so every file reaches it.
''' </summary>
Public Module LoggerExtensions
    ''' <summary>
    ''' Adds the calling member and line (properties MemberName and LineNumber) to the events
    ''' written through the returned logger.
    ''' </summary>
    <Extension()>
    Public Function Here(logger As ILogger, <CallerMemberName> Optional memberName As String = "", <CallerLineNumber> Optional lineNumber As Integer = 0) As ILogger
        Return logger.ForContext("MemberName", memberName).ForContext("LineNumber", lineNumber)
    End Function
End Module
