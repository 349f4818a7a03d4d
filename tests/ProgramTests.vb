' Tests that touch settings.ini or Windows Forms stay in this one class: xunit runs classes in parallel.
Public Class ProgramTests
    ''' <summary>
    ''' The same settings file that GetSetting reads; tests that write it delete it in Finally so
    ''' later tests start without it.
    ''' </summary>
    Private ReadOnly sIni As String = Application.StartupPath & "\settings.ini"

    <Fact>
    Sub FormShowsAndSavesSettings()
        ' Written before the form is created so its Load handler shows this value.
        INIWrite(sIni, "Settings", "theme", "dark")
        Dim form As New frmMain
        Try
            form.Show()
            ' Row 7 is theme because Load adds the keys in a fixed order.
            Assert.Equal("dark", form.dgvSettings.Rows(7).Cells(1).Value)
            form.dgvSettings.Rows(0).Cells(1).Value = "25"
            form.dgvSettings.Rows(7).Cells(1).Value = DBNull.Value
            form.btnSave.PerformClick()
            Assert.Equal("25", modINI.GetSetting("max_recent_results"))
            ' A DBNull cell is saved and read back as an empty string.
            Assert.Equal("", modINI.GetSetting("theme"))
        Finally
            form.Close()
            File.Delete(sIni)
        End Try
    End Sub

    <Fact>
    Sub MassSaveStopsAtMissingKey()
        Dim vals As New Hashtable From {{"max_recent_results", "5"}, {"max_search_results", "9"}}
        Try
            Assert.Throws(Of NullReferenceException)(Sub() MassSave(vals))
            ' Expects this key to have been saved before MassSave threw.
            Assert.Equal("9", modINI.GetSetting("max_search_results"))
        Finally
            File.Delete(sIni)
        End Try
    End Sub

    <Fact>
    Sub IniWriteAndRead()
        Dim sFile = Path.Combine(Path.GetTempPath(), "IniWriteAndRead.ini")
        File.Delete(sFile)
        Try
            INIWrite(sFile, "Settings", "a", "1")
            INIWrite(sFile, "Settings", "b", "2")
            Assert.Equal("1", INIRead(sFile, "Settings", "a", ""))
            INIWrite(sFile, "Settings", "a", "3")
            Assert.Equal("3", INIRead(sFile, "Settings", "a", ""))
            Assert.Equal("2", INIRead(sFile, "Settings", "b", ""))
            Assert.Equal("none", INIRead(sFile, "Settings", "c", "none"))
            INIWrite(sFile, "Settings", "long", New String("x"c, 1500))
            ' Writing 1500 characters reads back only the first 1023.
            Assert.Equal(New String("x"c, 1023), INIRead(sFile, "Settings", "long", ""))
        Finally
            File.Delete(sFile)
        End Try
    End Sub

    <Fact>
    Sub WaitForReturnsAfterProgramEnds()
        Dim sFile = Path.Combine(Path.GetTempPath(), "WaitFor.done")
        File.Delete(sFile)
        ' The file exists only once sleep ends, so the assertion below holds only if WaitFor
        ' blocks until the command exits.
        WaitFor("/bin/sh -c ""sleep 1; touch " & sFile & """")
        Assert.True(File.Exists(sFile))
        File.Delete(sFile)
    End Sub
End Class
