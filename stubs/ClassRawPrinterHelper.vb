' Stand-in for the raw printing helper: there is no Windows print spooler or Zebra label printer
' here. Each raw job is appended to PrinterJobs\<printer name>.prn beside the program; a print
' dialog that names no printer gets the name ZebraPrinter.
Public Class ClassRawPrinterHelper
    Public Shared Function SendStringToPrinter(ByVal printerName As String, ByVal text As String) As Boolean
        If printerName = "" Then printerName = "ZebraPrinter"
        Dim dir As String = IO.Path.Combine(My.Application.Info.DirectoryPath, "PrinterJobs")
        IO.Directory.CreateDirectory(dir)
        IO.File.AppendAllText(IO.Path.Combine(dir, printerName & ".prn"), text)
        Return True
    End Function
End Class
