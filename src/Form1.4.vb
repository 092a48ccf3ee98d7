' Starts a scale connection and sets the form's interface language. SendData picks the port source
' from two flags. A manual search, or a port chosen another way, connects directly; otherwise the
' checked-list selection is translated through two parallel name lists before connectionRoutine
' runs. TryComWrite sends text on SerialPort1 and discards any exception, so callers get no signal
' of a failed write. LanguageSetting rewrites menu, group box and radio button captions for code 0
' (English) or 2 (French) and also picks a default unit.
Imports System.IO
Imports System.Management
Imports System.Management.ManagementClass


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each call to connectionRoutine in this method is preceded by setting countR to 1 and
    ''' choosePort to 0.
    ''' </summary>
    Private Sub SendData()
        If manualsearch = False Then
            If choosePortA = False Then
                SavePort = CheckedListBox1.SelectedItem
                ' PortNameList1 and PortNameList2 are read as parallel arrays over indices 0
                ' through portIndex inclusive. The entry matching the selected caption is replaced
                ' by its counterpart, e.g. a match at t = 3 makes SavePort hold PortNameList2(3).
                ' If nothing matches, no connection is attempted.
                For t = 0 To portIndex
                    If PortNameList1(t) = SavePort Then
                        SavePort = PortNameList2(t)
                        ' countR becomes 1 whichever value pluOrReceipeStatus holds.
                        If pluOrReceipeStatus = 1 Then
                            countR = 1
                        Else
                            countR = 1
                        End If
                        choosePort = 0
                        connectionRoutine()
                        Exit Sub
                    End If
                Next
            Else
                If pluOrReceipeStatus = 1 Then
                    countR = 1
                Else
                    countR = 1
                End If
                choosePort = 0
                connectionRoutine()
            End If
        Else
            countR = 1
            choosePort = 0
            connectionRoutine()
        End If
    End Sub

    Private Sub TryComWrite(ByVal cmstr As String)
        Try
            ' Any exception from the write is swallowed, so a closed or missing port fails
            ' silently.
            SerialPort1.Write(cmstr)
        Catch
        End Try
    End Sub

    Private Sub LanguageSetting()
        ' Values other than 0 and 2 leave every caption unchanged.
        If settingLanguage = 0 Then
            file.Text = "File"
            edit.Text = "Edit"
            connection.Text = "Connection"
            help.Text = "Help"

            PLUErstellenToolStripMenuItem.Text = "Create PLU"
            pluOpen.Text = "Open PLU"
            RezepterstellenToolStripMenuItem.Text = "Create recipe"
            rezeptOpen.Text = "Open Recipe"
            appEnd.Text = "Exit"
            dataWriter.Text = "Write Data"
            transferTest.Text = "Test connection"
            McomportSearch.Text = "Search manual port"
            AcomportSearch.Text = "Search automatic port"
            userManual.Text = "User manual"
            autoSave.Text = "Save"
            SpeichernToolStripMenuItem.Text = "Save as"
            deletePLU.Text = "Delete PLU memory"
            deleteRecipe.Text = "Delete recipe memory"
            GroupBox3.Text = "Selection of scale"
            GroupBox2.Text = "Unities"
            RadioButton4.Text = "COMPACT SCALE STANDARD"
            RadioButton5.Text = "COMPACT SCALE PROFESSIONAL"
            ' Setting the language also changes the selected unit: pound for English here,
            ' kilogram for French below.
            RadioButton3.Checked = True
            RadioButton2.Text = "(kg) kilogram"
            RadioButton1.Text = "(g) Gram"
            RadioButton3.Text = "(lb) Pound"
        End If
        If settingLanguage = 2 Then
            file.Text = "Fichier"
            edit.Text = "Modifier"
            connection.Text = "Connexion"
            help.Text = "Aide"

            PLUErstellenToolStripMenuItem.Text = "Créer un produit"
            pluOpen.Text = "Ouvrir un produit"
            RezepterstellenToolStripMenuItem.Text = "Créer une recette"
            rezeptOpen.Text = "Ouvrir une recette"
            appEnd.Text = "Terminer"
            dataWriter.Text = "Ecriture"
            transferTest.Text = "Tester la connexion"
            McomportSearch.Text = "Détection manuelle port"
            AcomportSearch.Text = "Détection automatique port"
            userManual.Text = "Manuel d'utilisation"
            autoSave.Text = "Mémoriser"
            SpeichernToolStripMenuItem.Text = "Enregistrer sous"
            deletePLU.Text = "Effacer la mémoire PLU"
            deleteRecipe.Text = "Effacer la mémoire recette"
            GroupBox3.Text = "Choisir une balance"
            GroupBox2.Text = "Unité"
            RadioButton4.Text = "BALANCE COMPACTE STANDARD"
            RadioButton5.Text = "BALANCE COMPACTE PROFESSIONAL"
            RadioButton2.Checked = True
            RadioButton2.Text = "(kg) kilogramme"
            RadioButton1.Text = "(g) gramme"
            RadioButton3.Text = "(lb) livre"
        End If
    End Sub

End Class
