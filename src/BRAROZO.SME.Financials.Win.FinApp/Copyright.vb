Public Class Copyright

#Region "   Events  "
   Private Sub Copyright_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
      ' Giving the text box the form's back colour and no border makes it look like plain text on
      ' the form rather than an input field.
      txtCopyright.BackColor = Me.BackColor
      txtCopyright.BorderStyle = BorderStyle.None

      ' Paragraphs are joined with pairs of vbCrLf, which leaves a blank line between them, while
      ' the trademark sentence ends with a single break and runs straight into the next sentence;
      ' + and & both join the strings here.
      txtCopyright.Text = "(c) 1999-2008 Contoso Systems Ltd. All Rights Reserved." + Microsoft.VisualBasic.vbCrLf + Microsoft.VisualBasic.vbCrLf & _
                        "Microsoft, MS and .NET are registered trademarks and Windows and the Windows logo are trademarks of Microsoft Corporation." & Microsoft.VisualBasic.vbCrLf & _
                        "This Computer Software Product is a copyright work and is protected by the laws of the United Kingdom and throughout the World through international treaty." + Microsoft.VisualBasic.vbCrLf + Microsoft.VisualBasic.vbCrLf & _
                        "It is not only a civil wrong (which will be accompanied by severe penalties) but also a crime to use or copy this work outside of or without an Annual Licence and Support Agreement from Contoso Systems Ltd." + Microsoft.VisualBasic.vbCrLf + Microsoft.VisualBasic.vbCrLf & _
                        "You must use this work only in accordance with your Annual Licence and Support Agreement from Contoso Systems Ltd. This means complying with all of your obligations under such Agreement and treating this work just like a book. " & Microsoft.VisualBasic.vbCrLf + Microsoft.VisualBasic.vbCrLf & _
                        "By saying 'just like a book' we mean that you may not copy it without Contoso Systems Ltd's express written permission and you may only use ONE copy of this work at any one time."
   End Sub

   'Closes Copyright 
   Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
      ' OK saves nothing; it only dismisses the notice.
      Me.Close()
   End Sub

#End Region

End Class
