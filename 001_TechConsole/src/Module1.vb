Module Module1

    Function CheckConnection() As Long
        Cursor.Current = Cursors.WaitCursor

        ' This box is modal, so the check starts only after the technician dismisses it.
        MessageBox.Show("Checking network connection..")

        Dim oConn As New TechConsole.ezProxy.ezProxy()
        Dim ret As Boolean

        ret = oConn.CheckConnection()

        ' The wait cursor is cleared before either result message appears.
        Cursor.Current = Cursors.Default

        If ret Then
            MessageBox.Show(oConn.ConnectionStatus, "Connection Status")
        Else

            MsgBox("Error checking Proxy: " & vbCr & _
                oConn.ConnectionStatus, _
                MsgBoxStyle.OkOnly, "Connection Error")

        End If


    End Function

    Function GetSerialNumber() As String

        Return SystemSettings.SerialNumber

    End Function

    ''' <summary>
    ''' Runs the communication startup, then shutdown, then the application reset; only the last
    ''' Shell result is returned.
    ''' </summary>
    Public Function MOBI() As Long

        Shell("\application\communication\commmain.exe /startup ")
        Shell("\application\communication\commmain.exe /shutdown ")
        MOBI = Shell("\application\DALSALOR_Prod.exe /reset")
    End Function


    ''' <summary>
    ''' Runs the same three commands as MOBI.
    ''' </summary>
    Public Function UnMobi() As Long

        Shell("\application\communication\commmain.exe /startup ")
        Shell("\application\communication\commmain.exe /shutdown ")
        UnMobi = Shell("\application\DALSALOR_Prod.exe /reset")

    End Function

    ''' <summary>
    ''' SL commands use /crunch:1 with \application; PD commands use /crunch:2 with \windows.
    ''' </summary>
    Public Function SLBackupDB() As Long

        Dim lret As Long

        lret = Shell("\application\CRUNCH.exe /ns:DALSALOR_Prod /fn:Backup /crunch:1 /MachinePath:\application /+slab")
        SLBackupDB = lret

    End Function

    ''' <summary>
    ''' Same arguments as SLBackupDB except /fn.
    ''' </summary>
    Public Function SLRestoreDB() As Long

        Dim lret As Long

        lret = Shell("\application\CRUNCH.exe /ns:DALSALOR_Prod /fn:Restore /crunch:1 /MachinePath:\application /+slab")
        SLRestoreDB = lret

    End Function


    Function PDBackupDB() As Long
        Dim lret As Long

        lret = Shell("\application\CRUNCH.exe /ns:DALSALOR_Prod /fn:Backup /crunch:2 /MachinePath:\windows /+slab")

        Return lret

    End Function


    Function PDRestoreDB() As Long
        Dim lret As Long

        lret = Shell("\application\CRUNCH.exe /ns:DALSALOR_Prod /fn:Restore /crunch:2 /MachinePath:\windows /+slab")

        Return lret

    End Function


    Function WipeCYNENIA() As Long

        MsgBox("WipeCYNENIA: (Module 1): Not implemented")

    End Function

    Function WipeTPD() As Long

        MsgBox("WipeTPD: (Module 1): Not implemented")

    End Function

    Function WipeTPDR() As Long

        MsgBox("WipeTPDR: (Module 1): Not implemented")

    End Function


End Module
