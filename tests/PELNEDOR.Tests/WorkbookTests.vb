''' <summary>
''' The embedded workbook SAB.xlsx: what PRELIMDEF loads, and a bad check cell.
''' </summary>
Public Class WorkbookTests

    <Fact>
    Public Sub PrelimdefLoadsModelsPricesAndTexts()
        ProgramData.Load()
        Assert.Equal(0, CInt(FANCOIL_SELECTION_ERROR_CODE))
        Assert.Equal("CRC", FC(1).Model)
        Assert.Equal("CRSL ECM", FC(24).Model)
        Assert.Equal("30 2T", FC(1).SZ(3).Nam(1))
        Assert.Equal(5.0F, batter(1, 3, 1).Geometria)
        Assert.Equal(780.0F, FC(1).SZ(3).SP(1).AirFlowReal(1))
        Assert.Equal(520.0, Exec(1).Price(1, 3, 1, 0))
        Assert.Equal("EUR", Valuta)
        FrameParm(98)
        FramLin()
        Assert.Equal("New selection", FramLin())
    End Sub

    ''' <summary>
    ''' A wrong size in the CRC standard-speed check cells is error 51 with its message, and the
    ''' program ends (ExitProgImmediate): so it runs in a child test process.
    ''' </summary>
    <Fact>
    Public Sub WrongCheckCellIsCaughtAndEndsTheProgram()
        If Environment.GetEnvironmentVariable("PELNEDOR_CHILD") = "1" Then
            AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() Console.WriteLine("ERROR " & FANCOIL_SELECTION_ERROR_CODE & ": " & ERROR_MESSAGE)
            ISDLL = True
            ProgramData.Load()
            WORK_BOOK(WorkSheets.DatiTec)(292)(2) = "7"
            Read_DATITEC()
            Return
        End If
        Dim Args = Environment.GetCommandLineArgs()
        Dim Child As New ProcessStartInfo(Process.GetCurrentProcess().MainModule.FileName,
            """" & Args(0) & """ """ & New Uri(GetType(WorkbookTests).Assembly.CodeBase).LocalPath & """ -method " & GetType(WorkbookTests).FullName & ".WrongCheckCellIsCaughtAndEndsTheProgram") With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        Child.EnvironmentVariables("PELNEDOR_CHILD") = "1"
        Using P = Process.Start(Child)
            Dim Output = P.StandardOutput.ReadToEnd()
            P.WaitForExit()
            Assert.Equal(1, P.ExitCode)
            Assert.True(Output.Contains("ERROR 51: errore CRC standard speeds"), Output)
        End Using
    End Sub
End Class
