Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Threading
Imports Mono.Unix
Imports Mono.Unix.Native
Imports Serilog

Module MelroroMain

    ''' <summary>
    ''' Reads the connection string "dsn" and the setting "int_group" from TorraNor.exe.config, and
    ''' runs the dispatcher and the report, cleaner, zip, PDF-merge and PDF-to-PNG loops each on its
    ''' own thread, beside the e-mail threads, until it is told to stop (SIGTERM, or SIGINT from Ctrl+C).
    ''' Then it aborts the loops and exits.
    ''' </summary>
    Sub Main()
        Dim culture As New CultureInfo("sv-SE", False)
        CultureInfo.DefaultThreadCurrentCulture = culture
        CultureInfo.DefaultThreadCurrentUICulture = culture
        Thread.CurrentThread.CurrentCulture = culture
        Thread.CurrentThread.CurrentUICulture = culture

        dsn = ConfigurationManager.ConnectionStrings("dsn").ConnectionString
        int_group = CInt(ConfigurationManager.AppSettings("int_group"))
        Serilog.Log.Logger = New LoggerConfiguration().WriteTo.File(LOG_FOLDER & "reporthandler-.log", rollingInterval:=RollingInterval.Day).CreateLogger()
        log("rekylservice " & melroroServiceVersion & " starting, group " & int_group)

        Dim loops As ThreadStart() = {AddressOf syncHandler, AddressOf reportmainloop, AddressOf cleanermainloop,
                                      AddressOf zipmainloop, AddressOf pdfmergemainloop, AddressOf pdftopngmainloop}
        Dim threads = loops.Select(Function(l) New Thread(l) With {.IsBackground = True}).ToList()
        ' The loops take their folders and limits from the system configuration (some once, as they start), so they
        ' start once it has been read; without the database it is read again every 30 seconds until that succeeds.
        Dim starter As New Thread(Sub()
                                      Do
                                          Try
                                              ReadSystemConfiguration(New SqlConnection(dsn))
                                              resetSyncStatusesInGroup(New SqlConnection(dsn), int_group)
                                              Exit Do
                                          Catch ex As Exception
                                              log("Could not read the system configuration: " & ex.ToString)
                                          End Try
                                          Thread.Sleep(30000)
                                      Loop
                                      threads.ForEach(Sub(t) t.Start())
                                  End Sub) With {.IsBackground = True}
        starter.Start()
        Melroro.Postmark.Startup.Run(dsn)

        ' Mono raises no event for SIGTERM, and for SIGINT only in a terminal; UnixSignal sees both.
        UnixSignal.WaitAny({New UnixSignal(Signum.SIGTERM), New UnixSignal(Signum.SIGINT)})
        log("rekylservice stopping")
        threads.Where(Function(t) t.IsAlive).ToList().ForEach(Sub(t) t.Abort())
        threads.Where(Function(t) t.IsAlive).ToList().ForEach(Sub(t) t.Join(5000))
        log("rekylservice stopped")
        ' Mono waits for background threads at exit, and the report loop sleeps 60 s in its Catch.
        Environment.Exit(0)
    End Sub

End Module
