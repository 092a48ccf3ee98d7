' Handles the form's closing prompt, exporting dataGridTab1 with a semicolon separator, showing
' the user manual in Explorer, and the PLU and recipe delete commands. Most handlers branch on
' settingLanguage, where 0, 1 and 2 pick English, German and French text, and any other value
' skips the branch. autoSave_Click stores fileSize1 and clears SaveYesNo. Form1_Closing compares
' fileSize1 with the size of the working file in folder, and uses SaveYesNo to decide whether to
' ask. The delete commands set shared form fields and then call connectionRoutine, so those fields
' must be assigned before that call.
Imports System.Data.OleDb
Imports System.Data
Imports System.ComponentModel
Imports System.IO
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region

#Region "FormValueChange"

    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Try
            strFile2 = folder & pufferFile
            ' A table whose working copy was never written counts as changed (-1). With no table
            ' open, FileInfo.Length throws; the empty Catch then skips the prompt and leaves
            ' e.Cancel alone, so the form closes without asking.
            fileSize2 = If(pufferFile <> "" AndAlso Not System.IO.File.Exists(strFile2), -1, My.Computer.FileSystem.GetFileInfo(strFile2).Length)


            ' Equal sizes count as unchanged, so the close goes ahead without a prompt. Nothing in
            ' this handler sets e.Cancel to True, so the form closes on every path.
            If fileSize1 <> fileSize2 Then
                ' SaveYesNo is False right after an autosave. In that case the prompt is skipped
                ' once and the flag is set back to True, so the next close with a size difference
                ' asks again.
                If SaveYesNo = True Then
                    Dim result As Integer
                    ' Only 0, 1 and 2 are handled. With any other value the form closes with no
                    ' prompt, and plu.csv and rezept.csv stay in folder.
                    If settingLanguage = 0 Then
                        result = MsgBox("Do you want to save the data?", MsgBoxStyle.YesNo, "COMPACT SCALE")
                        If result = MsgBoxResult.Yes Then
                            ' saveCsvStatus marks a pending CSV save. It is run, remembered in
                            ' lastsaveCsvStatus and then cleared, so a later Yes still reaches
                            ' SaveCsv through lastsaveCsvStatus.
                            If saveCsvStatus = True Then
                                SaveCsv()
                                lastsaveCsvStatus = Me.saveCsvStatus
                                saveCsvStatus = False
                            ElseIf lastsaveCsvStatus = True Then
                                SaveCsv()
                            End If

                            ' The save dialog offers only the file name part of strFile1. For
                            ' example, C:\data\table.csv gives table.csv.
                            filename = Path.GetFileName(strFile1)
                            SaveFileDialog1.FileName = filename
                            SaveFileDialog1.ShowDialog()

                            ' plu.csv and rezept.csv in folder are removed on both Yes and No.
                            ' File.Delete raises no error when the file is already absent.
                            System.IO.File.Delete(folder + "\plu.csv")
                            System.IO.File.Delete(folder + "\rezept.csv")
                        Else
                            System.IO.File.Delete(folder + "\plu.csv")
                            System.IO.File.Delete(folder + "\rezept.csv")
                            e.Cancel = False
                        End If
                    ElseIf settingLanguage = 1 Then
                        ' Same steps as the English branch. The German prompt passes Nothing as
                        ' title, so MsgBox shows the application's title instead.
                        result = MsgBox("Wollen Sie die Daten speichern?", MsgBoxStyle.YesNo, _
                            Nothing)
                        If result = MsgBoxResult.Yes Then
                            If saveCsvStatus = True Then
                                SaveCsv()
                                lastsaveCsvStatus = Me.saveCsvStatus
                                saveCsvStatus = False
                            ElseIf lastsaveCsvStatus = True Then
                                SaveCsv()
                            End If

                            filename = Path.GetFileName(strFile1)
                            SaveFileDialog1.FileName = filename
                            SaveFileDialog1.ShowDialog()

                            System.IO.File.Delete(folder + "\plu.csv")
                            System.IO.File.Delete(folder + "\rezept.csv")
                        Else
                            System.IO.File.Delete(folder + "\plu.csv")
                            System.IO.File.Delete(folder + "\rezept.csv")
                            e.Cancel = False
                        End If
                    ElseIf settingLanguage = 2 Then
                        ' French text for the same steps as the English branch.
                        result = MsgBox("Voulez-vous enregistrer les données?", MsgBoxStyle.YesNo, _
                            "BALANCE COMPACTE")
                        If result = MsgBoxResult.Yes Then
                            If saveCsvStatus = True Then
                                SaveCsv()
                                lastsaveCsvStatus = Me.saveCsvStatus
                                saveCsvStatus = False
                            ElseIf lastsaveCsvStatus = True Then
                                SaveCsv()
                            End If

                            filename = Path.GetFileName(strFile1)
                            SaveFileDialog1.FileName = filename
                            SaveFileDialog1.ShowDialog()

                            System.IO.File.Delete(folder + "\plu.csv")
                            System.IO.File.Delete(folder + "\rezept.csv")
                        Else
                            System.IO.File.Delete(folder + "\plu.csv")
                            System.IO.File.Delete(folder + "\rezept.csv")
                            e.Cancel = False
                        End If
                    End If
                Else
                    SaveYesNo = True
                End If
            Else
                e.Cancel = False
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Autosave button"

    Private Sub autoSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles autoSave.Click
        ' SaveCsv runs before any path is chosen, so it has already run even when the user then
        ' cancels the dialog.
        SaveCsv()

        ' In VB, comparing a string with Nothing using = is also True for an empty string, so an
        ' empty path opens the dialog too.
        If strFile1 = Nothing Then
            Me.SaveFileDialog1.FileName = Nothing
            If Me.SaveFileDialog1.ShowDialog() <> DialogResult.OK Then
                Return
            End If
            ' The chosen path is kept in strFile1, so later clicks export straight to it without
            ' asking.
            strFile1 = Me.SaveFileDialog1.FileName
            Export(Me.dataGridTab1, strFile1, ";")
            ' The size is read once Export has written the chosen file. The closing check
            ' compares against this value.
            fileSize1 = My.Computer.FileSystem.GetFileInfo(strFile1).Length
            SaveYesNo = False
        Else
            ' This branch does not refresh fileSize1. Clearing SaveYesNo still lets the next close
            ' skip the prompt once.
            Export(Me.dataGridTab1, strFile1, ";")
            SaveYesNo = False
        End If

    End Sub

#End Region

#Region "UserManual button"

    ''' <summary>
    ''' Each language shows its own manual under the program folder. Other settingLanguage values do
    ''' nothing.
    ''' </summary>
    Private Sub userManual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles userManual.Click

        If settingLanguage = 0 Then
            OpenExplorerWithFile(" C:\Program Files\PLU\User Manual\English\User manual.pdf")

        ElseIf settingLanguage = 1 Then
            OpenExplorerWithFile(" C:\Program Files\PLU\User Manual\German\Bedienungsanleitung.pdf")
        ElseIf settingLanguage = 2 Then
            OpenExplorerWithFile(" C:\Program Files\PLU\User Manual\French\Manuel d'utilisation.pdf")
        End If

    End Sub

#End Region

#Region "Open User manual PDF"

    ''' <summary>
    ''' The /e,/select switches make Explorer open the file's folder with the file highlighted,
    ''' rather than opening the PDF itself. The path is wrapped in double quotes so any spaces in it
    ''' stay part of one argument.
    ''' </summary>
    Sub OpenExplorerWithFile(ByVal path As String)
        Dim info As New System.Diagnostics.ProcessStartInfo
        info.Arguments = "/e,/select,""" + path + """"
        info.FileName = "explorer.exe"
        System.Diagnostics.Process.Start(info)
    End Sub

#End Region

#Region "delete Rezept"

    ''' <summary>
    ''' Sets exactly the same fields as a confirmed recipe delete from the menu, but without asking
    ''' first.
    ''' </summary>
    Private Sub rezeptDelete()
        pluOrReceipeStatus = 1
        writeandDelete = 1
        deleteStatus = True
        plu = False
        recipe = True
        choosePort = 0
        countR = 1
        ' All fields are assigned before this call, so they are in place when connectionRoutine
        ' runs.
        connectionRoutine()
    End Sub

    ''' <summary>
    ''' A Yes answer sets pluOrReceipeStatus to 0 with plu True and recipe False. writeandDelete,
    ''' deleteStatus, choosePort and countR get the same values as for recipes. A No answer returns
    ''' with no field changed.
    ''' </summary>
    Private Sub PLULöschenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles deletePLU.Click

        If settingLanguage = 0 Then
            Dim result As Integer
            result = MsgBox("Do you want to delete PLU data?", MsgBoxStyle.YesNo, "COMPACT SCALE")
            If result = MsgBoxResult.Yes Then
                pluOrReceipeStatus = 0
                writeandDelete = 1
                deleteStatus = True
                plu = True
                recipe = False
                choosePort = 0
                countR = 1
                connectionRoutine()
            Else
                Return
            End If
        ElseIf settingLanguage = 1 Then
            Dim result As Integer
            result = MsgBox("Wollen Sie die PLU Daten löschen?", MsgBoxStyle.YesNo, _
                Nothing)
            If result = MsgBoxResult.Yes Then
                pluOrReceipeStatus = 0
                writeandDelete = 1
                deleteStatus = True
                plu = True
                recipe = False
                choosePort = 0
                countR = 1
                connectionRoutine()
            Else
                Return
            End If
        ElseIf settingLanguage = 2 Then
            Dim result As Integer
            result = MsgBox("Voulez-vous supprimer les données PLU?", MsgBoxStyle.YesNo, _
                "BALANCE COMPACTE")
            If result = MsgBoxResult.Yes Then
                pluOrReceipeStatus = 0
                writeandDelete = 1
                deleteStatus = True
                plu = True
                recipe = False
                choosePort = 0
                countR = 1
                connectionRoutine()
            Else
                Return
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the PLU command but with pluOrReceipeStatus 1, plu False and recipe True. On Yes the
    ''' fields match rezeptDelete exactly.
    ''' </summary>
    Private Sub RezeptLöschenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles deleteRecipe.Click
        If settingLanguage = 0 Then
            Dim result As Integer
            result = MsgBox("Do you want to delete recipe data?", MsgBoxStyle.YesNo, "COMPACT SCALE")
            If result = MsgBoxResult.Yes Then
                pluOrReceipeStatus = 1
                writeandDelete = 1
                deleteStatus = True
                plu = False
                recipe = True
                choosePort = 0
                countR = 1
                connectionRoutine()
            Else
                Return
            End If
        ElseIf settingLanguage = 1 Then
            Dim result As Integer
            result = MsgBox("Wollen Sie die Rezept Daten löschen?", MsgBoxStyle.YesNo, _
                Nothing)
            If result = MsgBoxResult.Yes Then
                pluOrReceipeStatus = 1
                writeandDelete = 1
                deleteStatus = True
                plu = False
                recipe = True
                choosePort = 0
                countR = 1
                connectionRoutine()
            Else
                Return
            End If
        ElseIf settingLanguage = 2 Then
            Dim result As Integer
            result = MsgBox("Voulez-vous supprimer les données recette?", MsgBoxStyle.YesNo, _
                "BALANCE COMPACTE")
            If result = MsgBoxResult.Yes Then
                pluOrReceipeStatus = 1
                writeandDelete = 1
                deleteStatus = True
                plu = False
                recipe = True
                choosePort = 0
                countR = 1
                connectionRoutine()
            Else
                Return
            End If
        End If
    End Sub

#End Region

End Class
