''' <summary>
''' Holds gReportStructure, the record Form1 casts each report to, reading ResAll and Info.
''' </summary>
Public Module modMain


    Structure gReportStructure
        Dim Oper As String
        Dim ResAll As String
        Dim Info As String
        Dim Prog As Integer
        Dim ProgText As String
        Dim Times As Single
        Dim Color As String
    End Structure

End Module
