Imports System.IO
Imports System.Threading
Imports System.Text
Imports System.Globalization
Public Class Form1

#Region "Declarations"

#End Region

    ''' <summary>
    ''' Reads the dropped .cvf file and writes filename_rv.cvf next to it. The Position and
    ''' Direction lines before EngineData are converted and all other lines are copied.
    ''' </summary>
    Private Sub Panel1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Panel1.DragDrop

        ' The cab-view numbers use "." as the decimal point, so the thread culture is fixed to
        ' en-US before any Convert.ToSingle or Convert.ToString call. It stays set for the rest of
        ' the program.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US", False)

        Dim sk5_cvf_infile As String
        Dim sk5_cvf_outfile As String
        Dim i, j, k, l, m As Integer
        Dim sk5_cvf_edited As String
        Dim returnValue As DialogResult
        Dim temp_label As String
        Dim old_font_size As Single
        Dim sk5_cvf_line() As String
        Dim posn_num, text_arr_num, pos_start, dir_start As Integer
        Dim sk5_cvf_line_split As String
        Dim pos_x, pos_y, pos_z As Single

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then

            ' the input is put into a string array. Note only one file is acceptible
            sk5_cvf_line = CType(e.Data.GetData(DataFormats.FileDrop), String())

            'we only care about the first file found in the array
            sk5_cvf_infile = sk5_cvf_line(0)

            'data validatiosn code
            If Mid(sk5_cvf_infile, sk5_cvf_infile.Length - 3, 4) <> ".cvf" And Mid(sk5_cvf_infile, sk5_cvf_infile.Length - 3, 4) <> ".CVF" Then
                'show the error using the label we have
                temp_label = Label1.Text
                old_font_size = Label1.Font.Size
                Label1.Text = " Must be a .cvf file! "
                Label1.Font = New System.Drawing.Font(Label1.Font.Name, 20, Label1.Font.Style, Label1.Font.Unit)
                Label1.BackColor = Color.Red
                System.Media.SystemSounds.Exclamation.Play() ' Play System Exclamation sound
                ' DoEvents lets the label repaint before Sleep blocks the UI thread for 2 seconds.
                My.Application.DoEvents()
                System.Threading.Thread.Sleep(2000)
                Label1.Font = New System.Drawing.Font(Label1.Font.Name, old_font_size, Label1.Font.Style, Label1.Font.Unit)
                Label1.Text = temp_label
                Label1.BackColor = Color.Yellow
                Exit Sub
            End If

            'change the file name from filename.cvf to filename_rv.cvf
            sk5_cvf_outfile = Mid(sk5_cvf_infile, 1, (sk5_cvf_infile.Length - 4)) & "_rv.cvf"

            'check if this destination file already exists, if so warn and ask the user


            If IO.File.Exists(sk5_cvf_outfile) = True Then
                ' Cancel leaves the existing file untouched and writes nothing.
                temp_label = "The file " & sk5_cvf_outfile & " already exists." & ControlChars.CrLf & "Overwrite this file?"
                returnValue = MessageBox.Show(temp_label, "MSTSbin _rv.cvf maker   Warning", _
                  MessageBoxButtons.OKCancel)
                'check the result
                If returnValue = DialogResult.Cancel Then
                    Exit Sub
                End If
            End If

            'set up reader/writer
            Dim objReader As New StreamReader(sk5_cvf_infile)
            ' False overwrites any existing file. The output is always written as UTF-16
            ' (Encoding.Unicode), whatever the input encoding.
            Dim objWriter As New StreamWriter(sk5_cvf_outfile, False, System.Text.Encoding.Unicode)
            ' Finally closes both files even when a number can't be read and the loop throws.
            Try

            'initialize some stuff
            j = 0 'j is the flag to start copying lines
            k = 0 'k counts the number of lines copied prior to the EngineData section
            l = 0 'l counts the number of Positon,Direction lines dropped

            'read all the liens one by one until Nothing
            Do
                sk5_cvf_edited = objReader.ReadLine()
                temp_label = sk5_cvf_edited 'this will get written back
                'does current line contain "EngineData"? - If so stop processing Positions, etc.
                i = -1
                ' ReadLine returns Nothing at end of file. The body still runs once more with
                ' Nothing, so every use of the line is guarded.
                If sk5_cvf_edited Is Nothing = True Then
                    'skip this for an Eof condition
                Else
                    i = sk5_cvf_edited.IndexOf("EngineData")
                End If
                If i <> -1 Then 'yes, and if so we will stop putting Positions, etc in
                    ' j is never reset, so from the EngineData line on every line is copied
                    ' unchanged.
                    j = 1
                End If

                ' m is reset for each line, so a drop affects only the current line.
                m = 0 'm is the flag that the current line is dropped

                'if the stop flag is not yet set do the normal processing
                If j = 0 Then

                    'Convert Position in lines which contain Position
                    i = -1
                    If sk5_cvf_edited Is Nothing = True Then
                        'skip this for an Eof condition
                    Else
                        i = sk5_cvf_edited.IndexOf("Position")
                    End If
                    If i <> -1 Then
                        k = k + 1
                        ' k counts Position and Direction lines before EngineData. Any beyond the
                        ' sixth are left out of the output.
                        If k > 6 Then 'MSTSBlnd1.5 did not accept more than 6.
                            m = 1 ' flag that we are dropping the line
                        End If
                        pos_start = sk5_cvf_edited.IndexOf("(")
                        ' IndexOf is 0-based but Mid is 1-based, so pos_start + 2 starts just
                        ' after "(". For "Position ( 1 2 3 )" the "(" is at index 9 and Mid from
                        ' 11 gives " 1 2 3 )".
                        sk5_cvf_line_split = Mid(sk5_cvf_edited, pos_start + 2)
                        sk5_cvf_line = Split(sk5_cvf_line_split, " ")
                        ' Only non-empty tokens are counted, so extra spaces do no harm. Only the
                        ' first three are used, which leaves out the trailing ")".
                        text_arr_num = 1
                        For posn_num = 0 To (sk5_cvf_line.Length - 1)
                            If sk5_cvf_line(posn_num) <> "" Then
                                If text_arr_num = 1 Then
                                    ' Mirror the position: x and z change sign, y stays. For
                                    ' example ( 0.5 2.1 3 ) becomes ( -0.5 2.1 -3 ).
                                    pos_x = Convert.ToSingle(sk5_cvf_line(posn_num)) * -1
                                End If
                                If text_arr_num = 2 Then
                                    pos_y = Convert.ToSingle(sk5_cvf_line(posn_num))
                                End If
                                If text_arr_num = 3 Then
                                    pos_z = Convert.ToSingle(sk5_cvf_line(posn_num)) * -1
                                End If
                                text_arr_num = text_arr_num + 1
                            End If
                        Next

                        'write the converted line to temp_label
                        temp_label = Mid(sk5_cvf_edited, 1, pos_start) & "( " & Convert.ToString(pos_x) & _
                          " " & Convert.ToString(pos_y) & " " & Convert.ToString(pos_z) & " )"

                    End If

                    'Convert Direction in lines which contain Direction
                    i = -1
                    If sk5_cvf_edited Is Nothing = True Then
                        'skip this for an Eof condition
                    Else
                        i = sk5_cvf_edited.IndexOf("Direction")
                    End If
                    If i <> -1 Then 'yes, and if so we will put the line in to the new file
                        k = k + 1
                        If k > 6 Then
                            m = 1 'MSTSBlnd1.5 did not accept more than 6.
                        End If
                        dir_start = sk5_cvf_edited.IndexOf("(")
                        sk5_cvf_line_split = Mid(sk5_cvf_edited, dir_start + 2)
                        sk5_cvf_line = Split(sk5_cvf_line_split, " ")
                        text_arr_num = 1
                        For posn_num = 0 To (sk5_cvf_line.Length - 1)
                            If sk5_cvf_line(posn_num) <> "" Then
                                If text_arr_num = 1 Then
                                    ' The Direction x and z values are copied as they are; only y
                                    ' is turned.
                                    pos_x = Convert.ToSingle(sk5_cvf_line(posn_num))
                                End If
                                If text_arr_num = 2 Then
                                    pos_y = Convert.ToSingle(sk5_cvf_line(posn_num))
                                    ' The cab is turned around by adding 180 to the Direction y
                                    ' angle, pushed away from zero in the same sign. For example
                                    ' 10 becomes 190, -10 becomes -190, and 0 becomes 180.
                                    If pos_y < 0 Then
                                        pos_y = pos_y - 180
                                    Else
                                        pos_y = pos_y + 180
                                    End If
                                End If
                                If text_arr_num = 3 Then
                                    pos_z = Convert.ToSingle(sk5_cvf_line(posn_num))
                                End If
                                text_arr_num = text_arr_num + 1
                            End If
                        Next

                        'write the converted line to temp_label
                        temp_label = Mid(sk5_cvf_edited, 1, dir_start) & "( " & Convert.ToString(pos_x) _
                          & " " & Convert.ToString(pos_y) & " " & Convert.ToString(pos_z) & " )"

                    End If
                Else
                    'this routine is now done with this section
                End If


                'write temp_label (potentially with trimmed content) to the output file
                'unless the whole line was a deleted line
                If m = 1 Then
                    ' Dropped lines are counted for the warning and never written.
                    l = l + 1
                Else
                    If sk5_cvf_edited Is Nothing = True Then
                        'skip this for an Eof condition
                    Else
                        objWriter.WriteLine(temp_label)
                    End If
                End If
            Loop Until sk5_cvf_edited Is Nothing

            Finally
            'close all channels
            objReader.Close()
            objWriter.Close()
            End Try

            temp_label = Label1.Text
            old_font_size = Label1.Font.Size
            ' l is above zero only when more than six Position or Direction lines were found.
            If l > 0 Then
                temp_label = Label1.Text
                old_font_size = Label1.Font.Size
                Label1.Text = "WARNING - " & CStr(l) & " Position and Direction" & ControlChars.CrLf & _
                    "lines have been dropped. Assuming" & ControlChars.CrLf & _
                    "the input was already converted" & ControlChars.CrLf & _
                    "to MSTSbin1.5.7."
                Label1.Font = New System.Drawing.Font(Label1.Font.Name, 10, Label1.Font.Style, Label1.Font.Unit)
                For i = 1 To 3
                    Label1.BackColor = Color.Red
                    ' DoEvents lets each flash repaint before Sleep blocks the UI thread.
                    My.Application.DoEvents()
                    System.Media.SystemSounds.Exclamation.Play() ' Play System Exclamation sound
                    System.Threading.Thread.Sleep(100)
                    Label1.BackColor = Color.White
                    My.Application.DoEvents()
                    System.Media.SystemSounds.Exclamation.Play() ' Play System Exclamation sound
                    System.Threading.Thread.Sleep(100)
                Next
                System.Threading.Thread.Sleep(3000)
                Label1.Font = New System.Drawing.Font(Label1.Font.Name, old_font_size, Label1.Font.Style, Label1.Font.Unit)
                Label1.Text = temp_label
                Label1.BackColor = Color.Yellow
            End If

            temp_label = Label1.Text
            old_font_size = Label1.Font.Size
            Label1.Text = "  Created _rv file  "
            Label1.Font = New System.Drawing.Font(Label1.Font.Name, 22, Label1.Font.Style, Label1.Font.Unit)
            Label1.BackColor = Color.Red
            Beep()
            My.Application.DoEvents()
            System.Threading.Thread.Sleep(2000)
            Label1.Font = New System.Drawing.Font(Label1.Font.Name, old_font_size, Label1.Font.Style, Label1.Font.Unit)
            Label1.Text = temp_label
            Label1.BackColor = Color.Yellow

            ' Six is the normal count and 12 is the count for a file already converted to 1.5.7.
            ' Any other count only warns; the output file has already been written.
            If k <> 6 And k <> 12 Then
                temp_label = "The file " & sk5_cvf_infile & " contained " & ControlChars.CrLf & CStr(k) & _
                   " Position or Direction lines before the EngineData line." & ControlChars.CrLf & _
                    "This is not normal... the usual value is 6 or 12(1.5.7)."
                returnValue = MessageBox.Show(temp_label, "MSTSbin _rv.cvf Maker   Warning", _
                    MessageBoxButtons.OK)
            End If

        End If
    End Sub

    Private Sub Panel1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Panel1.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' Without an Effect here the DragDrop event is not raised.
            e.Effect = DragDropEffects.All
        End If
    End Sub

End Class
