' Stands in for the host planning program: writes the registry as it does, starts DorviLin.exe under Mono and shows what comes back.
Module Host

    Function Main(ByVal Args() As String) As Integer
        ' The program's own registry path, as Form1's constructor sets RegRootShort. That constructor
        ' also starts the program, so the path is read from its code: the string loaded (Ldstr)
        ' right before the Call of the setter.
        Dim Ctor As Reflection.MethodBase = GetType(DorviLin.Form1).GetConstructor(Type.EmptyTypes)
        Dim IL() As Byte = Ctor.GetMethodBody.GetILAsByteArray
        Dim At As Integer = Enumerable.Range(0, IL.Length - 9).First(Function(i) IL(i) = Reflection.Emit.OpCodes.Ldstr.Value AndAlso IL(i + 5) = Reflection.Emit.OpCodes.Call.Value AndAlso Ctor.Module.ResolveMethod(BitConverter.ToInt32(IL, i + 6)).Name = "set_RegRootShort")
        Dim RegRoot As String = Ctor.Module.ResolveString(BitConverter.ToInt32(IL, At + 1))
        Dim Dir As String = AppDomain.CurrentDomain.BaseDirectory
        Dim Settings As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each Line In File.ReadAllLines(Path.Combine(Dir, "host.ini")).Concat(Args)
            Dim i As Integer = Line.IndexOf("="c)
            If i > 0 AndAlso Not Line.StartsWith("#") Then Settings(Line.Substring(0, i).Trim) = Environment.ExpandEnvironmentVariables(Line.Substring(i + 1).Trim)
        Next
        Dim Profile As String = Settings("Files\Profile_Path_local")

        If Args.Contains("--after") Then
            ' Mono caches registry keys per process: this is a new process, so it sees what the program wrote.
            Dim TT As RegistryKey = Registry.CurrentUser.CreateSubKey(RegRoot & "TimeTracking")
            Console.WriteLine("Save=" & TT.GetValue("Save") & " SaveRestart=" & TT.GetValue("SaveRestart"))
            Dim Store = New DirectoryInfo(Profile).GetFiles("*TimeTracking_*").OrderByDescending(Function(f) f.LastWriteTime).FirstOrDefault
            If Store IsNot Nothing Then
                Console.WriteLine(Store.FullName & ":")
                For Each Line In File.ReadAllLines(Store.FullName)
                    Console.WriteLine("  " & Line)
                Next
            End If
            If TT.GetValue("SaveRestart") <> "1" Then Return 0
            For Each Name In {"Res_ID_No", "Res_Ord_ID", "Res_Pro_ID", "Res_Name"}
                Settings("TimeTracking\" & Name) = TT.GetValue(Name)
            Next
            Console.WriteLine("Restart for " & Settings("TimeTracking\Res_Name"))
        End If

        Directory.CreateDirectory(Profile)
        For Each KV In Settings.Where(Function(s) s.Key.Contains("\"))
            Dim j As Integer = KV.Key.LastIndexOf("\"c)
            Dim Key As RegistryKey = Registry.CurrentUser.CreateSubKey(RegRoot & KV.Key.Substring(0, j))
            Key.SetValue(KV.Key.Substring(j + 1), KV.Value)
            Key.Flush()
        Next
        Dim Metrics As RegistryKey = Registry.CurrentUser.CreateSubKey("Control Panel\Desktop\WindowMetrics")
        If Metrics.GetValue("AppliedDPI") Is Nothing Then Metrics.SetValue("AppliedDPI", "96")
        Metrics.Flush()

        Dim Program As New ProcessStartInfo("mono", """" & Path.GetFullPath(Path.Combine(Dir, Settings("Exe"))) & """") With {.UseShellExecute = False}
        Program.EnvironmentVariables("MONO_IOMAP") = "all"
        Process.Start(Program).WaitForExit()

        Dim After As New ProcessStartInfo("mono", String.Join(" ", {Reflection.Assembly.GetExecutingAssembly.Location}.Concat(Args.Except({"--after"})).Concat({"--after"}).Select(Function(a) """" & a & """"))) With {.UseShellExecute = False}
        Dim Child As Process = Process.Start(After)
        Child.WaitForExit()
        Return Child.ExitCode
    End Function

End Module
