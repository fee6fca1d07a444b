' Does the host's part for FormMes: MesExample [OK counts] [NG counts], counts per site as 3,5.
Module MesExample

    ''' <summary>
    ''' Splits argument i at commas into per-site counts, "3,5" giving {3, 5}; a missing argument
    ''' gives {0}, one site with nothing, and a non-number makes CInt throw.
    ''' </summary>
    Function Counts(ByVal args() As String, ByVal i As Integer) As Integer()
        If args.Length <= i Then Return New Integer() {0}
        Return Array.ConvertAll(args(i).Split(","c), Function(s) CInt(s))
    End Function

    Sub Main(ByVal args() As String)
        Dim dev As UP2013Module.ModuleDLL.gDeviceStructure
        dev.types = "EMMC"
        Dim sta As UP2013Module.ModuleDLL.gStatsStructure
        sta.Ok = Counts(args, 0)
        sta.Ng = Counts(args, 1)

        Dim frm As New Mes.FormMes
        frm.Dev = dev
        frm.Sta = sta
        frm.Language = "Chinese"
        frm.ShowDialog()

        Console.WriteLine("Ok=" & frm.Ok)
        ' Lists every public field of the returned Mes by reflection, so new gMesStructure fields
        ' print without any change to this loop.
        For Each f As Reflection.FieldInfo In GetType(UP2013Module.ModuleDLL.gMesStructure).GetFields()
            Console.WriteLine("Mes." & f.Name & "=" & Convert.ToString(f.GetValue(frm.Mes)))
        Next
    End Sub

End Module
