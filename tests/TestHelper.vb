<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Answers the modal dialogs that the program's code opens while a test runs it.
Module TestHelper
    Public lstDialogs As New List(Of String)

    ' Runs actTest; frmKaniPass goes on in trial, every other modal dialog is closed and its title kept.
    Public Sub Answer_Dialogs(actTest As Action)
        Dim tmrAnswer As New Timer With {.Interval = 100}
        AddHandler tmrAnswer.Tick,
            Sub()
                For Each frmOpen As Form In Application.OpenForms.Cast(Of Form).ToList
                    If frmOpen.Modal = False Then Continue For
                    lstDialogs.Add(frmOpen.Text)
                    If TypeOf frmOpen Is frmKaniPass Then CType(frmOpen, frmKaniPass).cmdTrial.PerformClick() Else frmOpen.Close()
                Next
            End Sub
        lstDialogs.Clear()
        tmrAnswer.Start()
        Try
            actTest()
        Finally
            tmrAnswer.Dispose()
        End Try
    End Sub

    ' Starts frmMain as the program does, against the ORCA stand-in, with a new .ini.
    Public Function Start_Main() As frmMain
        Dim frmTest As New frmMain
        IO.File.Delete(Get_IniFilePath())
        strORCAIPAddress = "127.0.0.1"
        strORCAPort = If(Environment.GetEnvironmentVariable("ORCA_DB_PORT"), "15432")
        strORCADBName = "orca" : strORCAUser = "orca" : strORCAPassword = "orca"
        Put_Sys_ORCA2()
        strTokumeiMode = "0"
        Answer_Dialogs(Sub() frmTest.Show())
        Return frmTest
    End Function
End Module
