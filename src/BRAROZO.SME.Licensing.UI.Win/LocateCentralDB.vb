Option Explicit On
Option Strict On
Imports BRAROZO.SME.Functions
Imports System.Windows.Forms.DialogResult
Public Class LocateCentralDB
    Inherits System.Windows.Forms.UserControl

    Private Sub Locate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Locate.Click
        Dim myConfig As New ConfigReaderWriter
        OpenFileDialog1.DefaultExt = "*.DAT"
        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.FileName = "bk.dat"
        OpenFileDialog1.Title = "Locate bk.dat"
        Dim blnError As Boolean = False
        Dim blnFileFound As Boolean = False
        ' The setting is written only when the user picks an existing file and confirms.
        If OpenFileDialog1.ShowDialog() = OK Then
            blnFileFound = True
            ' Saves the folder with its trailing separator, so C:\Data\bk.dat stores C:\Data\ (and
            ' /data/bk.dat stores /data/ under Mono). A name with no separator stores an empty string.
            myConfig.WriteXMLData("configuration", "CommonFilesLocation", ConfigReaderWriter.ConfigFileType.AllUsers, CType(OpenFileDialog1.FileName.Substring(0, OpenFileDialog1.FileName.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1), String))
        Else
            blnError = True
        End If
    End Sub
End Class
