' Builds and runs a two-stage observation form whose questions, answer texts and button labels
' come from two semicolon-free text configuration files. Form_Grund_Load reads the session file,
' sizes the window and builds the session sheet. Its continue button, handled by
' Button_SessionSheet_Click, checks the answers, hides that sheet, reads the observation file,
' builds the observation sheet and writes the data header and SPSS syntax. Button_Weiter_Click
' then appends one semicolon-separated row per observation. Answers are never kept in variables: a
' choice button counts as selected only while its BackColor equals AuswahlHinten, and the click
' handlers, the completeness checks and the row writers all rely on that shared colour state.
Imports System.IO

Public Class Form_Grund

    ''' <summary>
    ''' Left and top margins in pixels; every question group and every bottom button is placed
    ''' relative to these.
    ''' </summary>
    Private Startlinks As Integer           'Variablen werden in Form_Grund_Load belegt
    Private Startoben As Integer
    Private AbstandBreit As Integer
    Private AbstandHoch As Integer
    ''' <summary>
    ''' Gap in pixels between neighbouring question groups; set only while the session file is
    ''' loaded, and the observation sheet reuses that value.
    ''' </summary>
    Private AbstandZwischen As Integer
    Private Buttonhoch As Integer
    ''' <summary>
    ''' Both names are relative, so they resolve against the current working directory. The session
    ''' file is read in Form_Grund_Load, the observation file only after the session sheet is
    ''' completed.
    ''' </summary>
    Private KonfigdateiSession As String = "ObservationConfigSession.txt"
    Private Konfigdatei As String = "ObservationConfig.txt"
    ''' <summary>
    ''' A button counts as unselected when its BackColor equals FarbeHinten and as selected when it
    ''' equals AuswahlHinten, so these two colours must stay different.
    ''' </summary>
    Private FarbeVorne As Color = Color.Black  'Vordefinierte Standardfarben
    Private FarbeHinten As Color = Color.LightGray
    Private FarbeEingabeHinten As Color = Color.White
    ''' <summary>
    ''' AuswahlHinten is the only selection marker; the completeness checks and the row writers
    ''' compare BackColor against it.
    ''' </summary>
    Private AuswahlVorne As Color = Color.Yellow
    Private AuswahlHinten As Color = Color.LightSteelBlue

    ''' <summary>
    ''' Upper bound for question and alternative indices; loops start at 1, so element 0 of each
    ''' array is never used and configured counts must stay within 1 to 20.
    ''' </summary>
    Private MaxF As Integer = 20            'maximale Anzahl an Fragen 
    Private MaxAlt As Integer = 20          'maximale Anzahl an Alternativen

    ''' <summary>
    ''' Controls of the observation sheet, indexed by question number from 1; Fragen_Button is
    ''' indexed (question, alternative).
    ''' </summary>
    Private Fragen_Group(MaxF) As GroupBox    'Objekte der Form
    Private Fragen_Button(MaxF, MaxAlt) As Button
    Private Fragen_Eingabe(MaxF) As TextBox
    Private Weiter_Button As Button
    Private Fehlt_Button As Button
    ''' <summary>
    ''' Prefix of the "question missing" message; the title of the unanswered question's group is
    ''' appended to it.
    ''' </summary>
    Private Fehlt_Text As String
    Private Anmerkung_Eingabe As TextBox
    Private Anmerkung_Button As Button
    Private Anmerkung_Label As Label
    ''' <summary>
    ''' Data file name with ".txt"; SPSSpeichern shares the same base name with ".sps". Both are set
    ''' only when the session file exists.
    ''' </summary>
    Private DateiSpeichern As String        'Datensatz bisher in diese Datei
    Private SPSSpeichern As String          'Variablen für SPSS - Import
    Private Fehler As String                'Anmerkung - Fehler
    Private FehlerSpeichern As String
    ''' <summary>
    ''' Row counter written as the first column; set to 1 once the observation sheet is built and
    ''' raised after each saved row.
    ''' </summary>
    Private NAktuell As Integer
    ''' <summary>
    ''' Controls and texts of the session sheet, laid out like their counterparts without the S
    ''' suffix.
    ''' </summary>
    Private Fragen_GroupS(MaxF) As GroupBox    'Objekte der Form
    Private Fragen_ButtonS(MaxF, MaxAlt) As Button
    Private Fragen_EingabeS(MaxF) As TextBox
    Private Weiter_ButtonS As Button
    Private Fehlt_ButtonS As Button
    Private Fehlt_TextS As String


    Private DataLabel As String             'Beginn der Zeile, beschreibt den Observer
    ''' <summary>
    ''' First value read from the session file; it begins the data file name and is written,
    ''' followed by a timestamp, into the second column of every row.
    ''' </summary>
    Private CodeDevice As String            'Kennzeichnung des Observers - Nummer?
    ''' <summary>
    ''' Column header used in the data header line for the combined device-code-and-timestamp
    ''' column.
    ''' </summary>
    Private NameCode As String
    Private NFragen As Integer              'Anzahl Fragen  von "ObservationConfig.txt"
    Private NAlternativen(MaxF) As Integer
    ''' <summary>
    ''' Question type per index: 1 independent multiple choice, 2 single choice, 3 multiple choice
    ''' whose first alternative excludes the rest, 4 free text box.
    ''' </summary>
    Private FragenTyp(MaxF) As Integer
    ''' <summary>
    ''' Default text of each type-4 box, read from the observation file and restored after each
    ''' saved row.
    ''' </summary>
    Private FragenText(MaxF) As String
    Private NFragenS As Integer              'Anzahl Fragen  von "ObservationConfigSession.txt"
    Private NAlternativenS(MaxF) As Integer
    Private FragenTypS(MaxF) As Integer
    ''' <summary>
    ''' FontGross sizes the group titles; FontGross2 sizes the answer buttons, text boxes and bottom
    ''' buttons.
    ''' </summary>
    Private FontGross As Integer
    Private FontGross2 As Integer
    Private FontGrossS As Integer
    Private FontGross2S As Integer
    ''' <summary>
    ''' Maximised window size measured in Form_Grund_Load; all widths and heights are fractions of
    ''' these.
    ''' </summary>
    Private ScreenBreit As Integer
    Private ScreenHoch As Integer
    Private FrageBreit As Integer
    Private AntwortBreit As Integer
    Private AntwortHoch As Integer
    Private FrageHoch(MaxF) As Integer

    ''' <summary>
    ''' Saves one observation row, but only when every choice question on the observation sheet has
    ''' at least one selected button; otherwise it shows the missing-question message and writes
    ''' nothing.
    ''' </summary>
    Private Sub Button_Weiter_Click(sender As Object, e As EventArgs)           'Button "Weiter - Speichern"

        Dim Zeile As String                                         'für Datei-Speicherung im Textformat
        Dim AlleBeantwortet As Boolean = True                       'Prüfung, ob alle Fentster beantwortet sind.
        Dim FragenFehlt As Integer                                  'Variable für die Nummer der Frage, die noch nicht beantwortet ist; Datenvergabe erfolgt innerhalb der If - Schleife!
        Dim FrageBeantw As Boolean
        Dim i, j As Integer
        Dim DateiTxt As StreamWriter
        Fehlt_Button.Visible = False
        '------------ Check auf vollständige Beantwortung aller relevanten Fragen----------------------
        '----------------------------------------------start check------------------------------------
        For i = 1 To NFragen
            ' Type-4 text boxes are never checked, so an empty or unchanged text still passes.
            If FragenTyp(i) >= 1 And FragenTyp(i) <= 3 Then         'Bei Alternativ- und Auswahlfragen darf keine bleiben!
                FrageBeantw = False
                For j = 1 To NAlternativen(i)       'Aus Sicherheitsgründen: alle Fragen durchlaufen und festhalten, ob beantwortete dabei ist.
                    ' All alternatives are scanned, not stopped at the first hit; one selected
                    ' button is enough to count the question as answered.
                    If AuswahlHinten = Fragen_Button(i, j).BackColor Then
                        FrageBeantw = True
                    End If
                Next
                If FrageBeantw = False Then
                    AlleBeantwortet = False
                    ' With several unanswered questions, the last one found is the one named in
                    ' the message.
                    FragenFehlt = i
                End If
            End If
        Next
        '---end check---
        If AlleBeantwortet = True Then
            '-----------------Daten abspeichern - start---------------------------------
            DateiTxt = My.Computer.FileSystem.OpenTextFileWriter(DateiSpeichern, True)      'single line 
            ' Row layout is counter; device code and timestamp; session answers; observation
            ' answers. This column order matches the header line built in
            ' Button_SessionSheet_Click.
            Zeile = NAktuell & ";"
            ' Code and timestamp parts are appended with no separator between them, each number as
            ' its plain decimal text, so together they form one column.
            Zeile = Zeile & CodeDevice
            Zeile = Zeile & Date.Now.Year.ToString
            Zeile = Zeile & Date.Now.Month.ToString
            Zeile = Zeile & Date.Now.Day.ToString
            Zeile = Zeile & Date.Now.Hour.ToString
            Zeile = Zeile & Date.Now.Minute.ToString
            Zeile = Zeile & Date.Now.Second.ToString
            Zeile = Zeile & Date.Now.Millisecond.ToString
            ' The session sheet's buttons keep their colours after that sheet is hidden and are
            ' never reset here, so the same session answers are repeated in every row.
            For i = 1 To NFragenS                'Alle Frage/Antwort-Kombinationen
                Select Case FragenTypS(i)
                    Case 1, 2, 3
                        For j = 1 To NAlternativenS(i)
                            Select Case FragenTypS(i)
                                ' Single choice writes the number of the selected alternative, for
                                ' example ";3" for the third button; unselected buttons add
                                ' nothing, so the question takes one column.
                                Case 2
                                    If Fragen_ButtonS(i, j).BackColor = AuswahlHinten Then
                                        Zeile = Zeile & ";" & j
                                    End If
                                ' Multiple choice writes one 0/1 column per alternative; four
                                ' alternatives with the second selected give ";0;1;0;0".
                                Case 1, 3
                                    If Fragen_ButtonS(i, j).BackColor = AuswahlHinten Then
                                        Zeile = Zeile & ";" & "1"
                                    Else
                                        Zeile = Zeile & ";" & "0"
                                    End If
                            End Select
                        Next
                    ' Free text is written as typed into its own column.
                    Case 4
                        Zeile = Zeile & ";" & Fragen_EingabeS(i).Text
                End Select
            Next
            For i = 1 To NFragen                'Alle Frage/Antwort-Kombinationen
                Select Case FragenTyp(i)
                    Case 1, 2, 3
                        For j = 1 To NAlternativen(i)
                            Select Case FragenTyp(i)
                                Case 2
                                    If Fragen_Button(i, j).BackColor = AuswahlHinten Then
                                        Zeile = Zeile & ";" & j
                                    End If
                                Case 1, 3
                                    If Fragen_Button(i, j).BackColor = AuswahlHinten Then
                                        Zeile = Zeile & ";" & "1"
                                    Else
                                        Zeile = Zeile & ";" & "0"
                                    End If
                            End Select
                        Next
                    Case 4
                        Zeile = Zeile & ";" & Fragen_Eingabe(i).Text
                End Select
            Next
            ' The file is opened in append mode for each row and closed right after, so rows
            ' already written stay in the file even if the program ends.
            DateiTxt.WriteLine(Zeile)
            DateiTxt.Close()
            '-----------------Daten abspeichern - end---------------------------------

            '-----------Alle Eingaben löschen - start-----------------------------------
            For i = 1 To NFragen                'Fragen / SPS Vars anlegen
                For j = 1 To NAlternativen(i)
                    Select Case FragenTyp(i)
                        Case 1, 2, 3
                            ' Resetting the colours to FarbeHinten is what clears the answers,
                            ' because selection exists only as the AuswahlHinten colour.
                            Fragen_Button(i, j).BackColor = FarbeHinten
                            Fragen_Button(i, j).ForeColor = FarbeVorne
                    End Select
                Next
                Select Case FragenTyp(i)
                    Case 4
                        ' Type-4 boxes return to the default text read from the configuration, not
                        ' to an empty string.
                        Fragen_Eingabe(i).Text = FragenText(i)
                End Select
            Next
            ' The label shows the number the next row will get.
            NAktuell = NAktuell + 1
            AktuellerDatensatz.Text = DateiSpeichern & "- Observation N# " & NAktuell        'Nummer des Datensatzes muss in jeder Form sichtbar gemacht werden.
            '-----------Alle Eingaben löschen - end-------------------------------------
        Else                    'Meldung 'Frage xx nicht beantwortet
            ' The message button is shown with the prefix plus the group title of the missing
            ' question; clicking it hides it again.
            Fehlt_Button.Text = Fehlt_Text & Fragen_Group(FragenFehlt).Text
            Fehlt_Button.Visible = True
        End If
    End Sub

    Private Sub Button_Fehlt_Click(sender As Object, e As EventArgs)           'Button "Frage nicht beantwortet"
        ' Shared by both message buttons; it hides whichever button was clicked, with late binding
        ' on the sender.
        sender.visible = False
    End Sub

    Private Sub Button_Anmerkung_Click(sender As Object, e As EventArgs)       'Button "Anmerkung/sonstiges"
        ' Toggles between two states. The first click shows the label and an empty input box and
        ' switches the button caption; the second click hides them and saves the note.
        If Anmerkung_Eingabe.Visible = False Then
            Anmerkung_Label.Visible = True
            Anmerkung_Eingabe.Text = ""
            Anmerkung_Eingabe.Visible = True
            Anmerkung_Button.Text = FehlerSpeichern
        Else
            Anmerkung_Label.Visible = False
            Dim LD As StreamWriter
            Anmerkung_Eingabe.Visible = False
            Anmerkung_Button.Text = Fehler
            ' The note is appended as a separate line of its own between the data rows, without
            ' counter, code or semicolons.
            LD = My.Computer.FileSystem.OpenTextFileWriter(DateiSpeichern, True) 'single line Anmerkung
            LD.WriteLine(Anmerkung_Eingabe.Text)
            LD.Close()
        End If
    End Sub

    Private Sub Button_Antworten_Alt_Click(sender As Object, e As EventArgs) 'Antwortbutton Typ 2 - Auswahl im Normalfall
        Dim i As Integer                                                     '2018, ein Panel weniger mit Farben
        Dim AntwortIndex As Integer
        Dim FragenIndex As Integer
        ' Tag holds question*100+alternative; for Tag 307 the question is Truncate(3.07) = 3 and
        ' the alternative 307 - 300 = 7. This works while alternatives stay below 100.
        FragenIndex = Math.Truncate(sender.tag / 100)
        AntwortIndex = sender.tag - (FragenIndex * 100)
        ' Single choice: every other alternative of the question is cleared, and the clicked one
        ' flips, so clicking the selected button again leaves the question with none selected.
        For i = 1 To NAlternativen(FragenIndex)
            If i <> AntwortIndex Then
                Fragen_Button(FragenIndex, i).BackColor = FarbeHinten
                Fragen_Button(FragenIndex, i).ForeColor = FarbeVorne
            Else
                ' Comparison with FarbeHinten decides whether the button is currently unselected.
                If sender.backcolor = FarbeHinten Then
                    sender.BackColor = AuswahlHinten
                    sender.ForeColor = AuswahlVorne 'Color.Yellow
                Else
                    sender.BackColor = FarbeHinten
                    sender.ForeColor = FarbeVorne 'Color.Black
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same single-choice logic as Button_Antworten_Alt_Click, applied to the session sheet arrays.
    ''' </summary>
    Private Sub Button_Antworten_Alt_Click_Session(sender As Object, e As EventArgs) 'Antwortbutton Typ 2 - Auswahl im Normalfall
        Dim i As Integer                                                     '2018, ein Panel weniger mit Farben
        Dim AntwortIndex As Integer
        Dim FragenIndex As Integer
        FragenIndex = Math.Truncate(sender.tag / 100)
        AntwortIndex = sender.tag - (FragenIndex * 100)
        For i = 1 To NAlternativenS(FragenIndex)
            If i <> AntwortIndex Then
                Fragen_ButtonS(FragenIndex, i).BackColor = FarbeHinten
                Fragen_ButtonS(FragenIndex, i).ForeColor = FarbeVorne
            Else
                If sender.backcolor = FarbeHinten Then
                    sender.BackColor = AuswahlHinten
                    sender.ForeColor = AuswahlVorne 'Color.Yellow
                Else
                    sender.BackColor = FarbeHinten
                    sender.ForeColor = FarbeVorne 'Color.Black
                End If
            End If
        Next
    End Sub

    Private Sub Button_Antworten_Typ3_Click(sender As Object, e As EventArgs)
        Dim i As Integer
        Dim AntwortIndex As Integer
        Dim FragenIndex As Integer
        FragenIndex = Math.Truncate(sender.tag / 100)
        AntwortIndex = sender.tag - (FragenIndex * 100)
        ' The clicked button flips first; the exclusion rule below only clears other buttons and
        ' never selects one.
        If sender.backcolor = FarbeHinten Then
            sender.BackColor = AuswahlHinten
            sender.ForeColor = AuswahlVorne 'Color.Yellow
        Else
            sender.BackColor = FarbeHinten
            sender.ForeColor = FarbeVorne 'Color.Black
        End If
        ' The first alternative excludes all others: choosing it clears alternatives 2 and up, and
        ' choosing any other clears alternative 1. Selecting 3, then 1, leaves only 1 set;
        ' selecting 2 next clears 1.
        If AntwortIndex = 1 Then
            For i = 2 To NAlternativen(FragenIndex)
                Fragen_Button(FragenIndex, i).BackColor = FarbeHinten
                Fragen_Button(FragenIndex, i).ForeColor = FarbeVorne
            Next
        Else
            Fragen_Button(FragenIndex, 1).BackColor = FarbeHinten
            Fragen_Button(FragenIndex, 1).ForeColor = FarbeVorne
        End If
    End Sub

    Private Sub Button_Antworten_Typ1_Click(sender As Object, e As EventArgs)
        ' Type 1 alternatives toggle independently.
        If sender.backcolor = FarbeHinten Then
            sender.BackColor = AuswahlHinten
            sender.ForeColor = AuswahlVorne 'Color.Yellow
        Else
            sender.BackColor = FarbeHinten
            sender.ForeColor = FarbeVorne 'Color.Black
        End If
    End Sub

    ''' <summary>
    ''' Same exclusion rule as Button_Antworten_Typ3_Click, applied to the session sheet arrays.
    ''' </summary>
    Private Sub Button_Antworten_Typ3_Click_Session(sender As Object, e As EventArgs)
        Dim i As Integer
        Dim AntwortIndex As Integer
        Dim FragenIndex As Integer
        FragenIndex = Math.Truncate(sender.tag / 100)
        AntwortIndex = sender.tag - (FragenIndex * 100)
        If sender.backcolor = FarbeHinten Then
            sender.BackColor = AuswahlHinten
            sender.ForeColor = AuswahlVorne 'Color.Yellow
        Else
            sender.BackColor = FarbeHinten
            sender.ForeColor = FarbeVorne 'Color.Black
        End If
        If AntwortIndex = 1 Then
            For i = 2 To NAlternativenS(FragenIndex)
                Fragen_ButtonS(FragenIndex, i).BackColor = FarbeHinten
                Fragen_ButtonS(FragenIndex, i).ForeColor = FarbeVorne
            Next
        Else
            Fragen_ButtonS(FragenIndex, 1).BackColor = FarbeHinten
            Fragen_ButtonS(FragenIndex, 1).ForeColor = FarbeVorne
        End If
    End Sub

    ''' <summary>
    ''' Session sheet counterpart of the independent toggle; it needs no tag because no other button
    ''' is touched.
    ''' </summary>
    Private Sub Button_Antworten_Typ1_Click_Session(sender As Object, e As EventArgs)
        If sender.backcolor = FarbeHinten Then
            sender.BackColor = AuswahlHinten
            sender.ForeColor = AuswahlVorne 'Color.Yellow
        Else
            sender.BackColor = FarbeHinten
            sender.ForeColor = FarbeVorne 'Color.Black
        End If
    End Sub

    ''' <summary>
    ''' Completes the session sheet. When every session choice question has an answer, it hides that
    ''' sheet, builds the observation sheet from the observation file and writes the data header and
    ''' SPSS syntax; this must run before Button_Weiter_Click can be used.
    ''' </summary>
    Private Sub Button_SessionSheet_Click(sender As Object, e As EventArgs)           'Button "Weiter - Speichern"
        Dim i, j, k As Integer
        Dim DefinierteVar As String
        Dim AlleBeantwortet As Boolean = True                       'Prüfung, ob alle Fentster beantwortet sind.
        Dim FragenFehlt As Integer                                  'Variable für die Nummer der Frage, die noch nicht beantwortet ist; Datenvergabe erfolgt innerhalb der If - Schleife!
        Dim FrageBeantw As Boolean
        Fehlt_ButtonS.Visible = False
        '------------ Check auf vollständige Beantwortung aller relevanten Fragen----------------------
        '----------------------------------------------start check------------------------------------
        For i = 1 To NFragenS
            ' The same completeness rule as on the observation sheet: type 4 is skipped, and each
            ' choice question needs at least one selected button.
            If FragenTypS(i) >= 1 And FragenTypS(i) <= 3 Then         'Bei Alternativ- und Auswahlfragen darf keine bleiben!
                FrageBeantw = False
                For j = 1 To NAlternativenS(i)       'Aus Sicherheitsgründen: alle Fragen durchlaufen und festhalten, ob beantwortete dabei ist.
                    If AuswahlHinten = Fragen_ButtonS(i, j).BackColor Then
                        FrageBeantw = True
                    End If
                Next
                If FrageBeantw = False Then
                    AlleBeantwortet = False
                    FragenFehlt = i
                End If
            End If
        Next
        '---end check---
        If AlleBeantwortet = True Then
            '-----------Alle Eingaben aus Session_Sheet löschen - start-----------------------------------
            For i = 1 To NFragenS                'Fragen / SPS Vars anlegen
                ' The session controls are only hidden, not disposed; their texts and colours are
                ' still read later for the header, the SPSS syntax and every data row.
                Fragen_GroupS(i).Visible = False
                For j = 1 To NAlternativenS(i)
                    Select Case FragenTypS(i)
                        Case 1, 2, 3
                            Fragen_ButtonS(i, j).Visible = False
                        Case 4
                            Fragen_EingabeS(i).Visible = False
                    End Select
                Next
            Next
            ' Hides the session continue button so the session cannot be completed twice.
            sender.Visible = False  'neu 7.2

            '------------------Start Observation Sheet--------------------------------------
            If My.Computer.FileSystem.FileExists(Konfigdatei) Then

                Dim DateiSPS As StreamWriter
                Dim DateiTxt As StreamWriter
                Dim key As String

                ' The file alternates a caption line, read into key and discarded, with a value
                ' line. If the file is missing, the session sheet disappears and no observation
                ' sheet appears.
                Dim Streamreader = My.Computer.FileSystem.OpenTextFileReader(Konfigdatei)
                ' Two leading lines are skipped before the data label.
                key = Streamreader.ReadLine
                key = Streamreader.ReadLine
                'Lese DataLabel
                DataLabel = Streamreader.ReadLine
                key = Streamreader.ReadLine
                key = Streamreader.ReadLine
                ' Val returns 0 for text that does not start with a number.
                FontGross = Val(key)
                key = Streamreader.ReadLine               '7.2
                key = Streamreader.ReadLine
                FontGross2 = Val(key)                     '7.2
                key = Streamreader.ReadLine
                NameCode = Streamreader.ReadLine          'Label Name infos
                key = Streamreader.ReadLine     'Anzahl Fragen
                key = Streamreader.ReadLine
                ' At least one question is required here, because NFragen is the divisor in the
                ' width calculation below.
                NFragen = Val(key)
                key = Streamreader.ReadLine
                ' Total width minus the outer margin, shared among the questions; with ScreenBreit
                ' 1400, AbstandBreit 100, three questions and a gap of 10, each group is
                ' Truncate(1300/3) - 10 = 423 pixels wide.
                FrageBreit = Math.Truncate((ScreenBreit - AbstandBreit) / NFragen) - AbstandZwischen
                AntwortBreit = FrageBreit
                For i = 1 To NFragen
                    Fragen_Group(i) = New GroupBox
                    Fragen_Group(i).Parent = Me
                    ' Groups are placed side by side in one row, each shifted by its width plus
                    ' the gap.
                    Fragen_Group(i).Location = New Point(Startlinks + (FrageBreit + AbstandZwischen) * (i - 1), Startoben)
                    key = Streamreader.ReadLine
                    Fragen_Group(i).Text = key
                    Fragen_Group(i).Font = New Font("Arial", FontGross, FontStyle.Regular)
                Next
                key = Streamreader.ReadLine
                'Anzahl Alternativen
                k = 0
                ' k keeps the largest alternative count, so the row height fits the longest
                ' question.
                For i = 1 To NFragen
                    key = Streamreader.ReadLine
                    NAlternativen(i) = Val(key)
                    If NAlternativen(i) > k Then
                        k = NAlternativen(i)
                    End If
                Next
                ' With a 975-pixel window, AbstandHoch 325 and at most five alternatives, each
                ' answer button is Round(650/5) = 130 pixels high; k must be at least 1.
                AntwortHoch = Math.Round((ScreenHoch - AbstandHoch) / k)
                ' Buttons are widened to at least their height, so answers are never narrower than
                ' tall.
                If AntwortHoch > AntwortBreit Then
                    AntwortBreit = AntwortHoch
                End If        'neu 7.1
                LabelGross.Font = New Font("Arial", FontGross2, FontStyle.Regular) 'neu 7.2
                ' The bottom-button height is half of LabelGross's width after its font is set,
                ' while the session sheet uses the full width.
                Buttonhoch = Math.Truncate(LabelGross.Size.Width / 2)
                key = Streamreader.ReadLine
                'FragenTyp einlesen
                For i = 1 To NFragen
                    ' One type line per question, in the same order as the titles and alternative
                    ' counts.
                    key = Streamreader.ReadLine
                    FragenTyp(i) = Val(key)
                Next
                For i = 1 To NFragen
                    ' The group height grows with its own alternative count plus the top margin
                    ' for the title.
                    Fragen_Group(i).Size = New Point(FrageBreit, NAlternativen(i) * AntwortHoch + Startoben)
                    ' Each question's block begins with one caption line that is skipped.
                    key = Streamreader.ReadLine
                    Select Case FragenTyp(i)
                        Case 1, 2, 3 '2018, ein Panel weniger mit Farben
                            For j = 1 To NAlternativen(i)
                                Fragen_Button(i, j) = New Button
                                Fragen_Button(i, j).Parent = Fragen_Group(i)
                                ' Buttons stack vertically inside their group, one AntwortHoch
                                ' apart below the title margin.
                                Fragen_Button(i, j).Location = New Point(1, (Startoben + (j - 1) * AntwortHoch))
                                Fragen_Button(i, j).Size = New Point(AntwortBreit, AntwortHoch)
                                Fragen_Button(i, j).Font = New Font("Arial", FontGross2, FontStyle.Bold) '2018, Fontgrösse, die schon beim Start eingelesen wurde.
                                Fragen_Button(i, j).BackColor = FarbeHinten
                                Fragen_Button(i, j).ForeColor = FarbeVorne
                                key = Streamreader.ReadLine
                                Fragen_Button(i, j).Text = key
                            Next
                        Case 4
                            Fragen_Eingabe(i) = New TextBox
                            Fragen_Eingabe(i).Parent = Fragen_Group(i)
                            Fragen_Eingabe(i).Location = New Point(1, Startoben)
                            Fragen_Eingabe(i).Size = New Point(AntwortBreit - (Math.Truncate(AbstandZwischen / 2)), AntwortHoch)
                            Fragen_Eingabe(i).Font = New Font("Arial", FontGross2, FontStyle.Regular) 'Neue Fontgrösse
                            Fragen_Eingabe(i).BackColor = FarbeEingabeHinten
                            Fragen_Eingabe(i).ForeColor = FarbeVorne
                            ' The default text is kept in FragenText so that Button_Weiter_Click
                            ' can restore it after each row.
                            FragenText(i) = Streamreader.ReadLine
                            Fragen_Eingabe(i).Text = FragenText(i)
                    End Select
                Next
                ' Handlers are attached only after all buttons exist; each button's Tag carries
                ' its own question and alternative, for example 205 for question 2, alternative 5.
                For i = 1 To NFragen
                    For j = 1 To NAlternativen(i)
                        Select Case FragenTyp(i)
                            Case 1
                                AddHandler Fragen_Button(i, j).Click, AddressOf Button_Antworten_Typ1_Click
                                Fragen_Button(i, j).Tag = i * 100 + j
                            Case 2
                                AddHandler Fragen_Button(i, j).Click, AddressOf Button_Antworten_Alt_Click
                                Fragen_Button(i, j).Tag = i * 100 + j
                            Case 3 '2018, ein Panel weniger mit Farben
                                AddHandler Fragen_Button(i, j).Click, AddressOf Button_Antworten_Typ3_Click
                                Fragen_Button(i, j).Tag = i * 100 + j
                        End Select
                    Next
                Next
                Weiter_Button = New Button
                Weiter_Button.Parent = Me
                ' Centred horizontally and kept one margin above the bottom edge of the window.
                Weiter_Button.Location = New Point(Math.Truncate(ScreenBreit / 2) - Math.Truncate(AntwortBreit / 2), ScreenHoch - Buttonhoch - Startoben)
                key = Streamreader.ReadLine
                key = Streamreader.ReadLine
                Weiter_Button.Text = key
                Weiter_Button.Font = New Font("Arial", FontGross2, FontStyle.Regular)
                Weiter_Button.Size = New Point(AntwortBreit, Buttonhoch)
                AddHandler Weiter_Button.Click, AddressOf Button_Weiter_Click
                'Button  "Frage noch nicht beantwortet" ,
                Fehlt_Button = New Button
                ' The message button sits at the left margin in the same row as the continue
                ' button and starts hidden.
                Fehlt_Button.Parent = Me
                Fehlt_Button.Location = New Point(Startlinks, ScreenHoch - Buttonhoch - Startoben)
                key = Streamreader.ReadLine
                key = Streamreader.ReadLine
                Fehlt_Button.Text = key
                Fehlt_Text = key
                Fehlt_Button.Font = New Font("Arial", FontGross2, FontStyle.Regular)
                ' One and a half answer widths wide, leaving room for the prefix plus a group
                ' title.
                Fehlt_Button.Size = New Point(Math.Truncate(AntwortBreit * 1.5), Buttonhoch)
                Fehlt_Button.TextAlign = ContentAlignment.MiddleLeft
                Fehlt_Button.Visible = False
                AddHandler Fehlt_Button.Click, AddressOf Button_Fehlt_Click
                'Button "Anmerkung/sonstiges"
                Anmerkung_Button = New Button
                Anmerkung_Button.Parent = Me
                ' Placed right of the continue button, one gap away.
                Anmerkung_Button.Location = New Point(Weiter_Button.Location.X + Weiter_Button.Size.Width + AbstandZwischen, ScreenHoch - Buttonhoch - Startoben)
                key = Streamreader.ReadLine
                key = Streamreader.ReadLine
                Anmerkung_Button.Text = key
                ' The original caption is kept in Fehler so the note toggle can restore it after
                ' saving.
                Fehler = key
                Anmerkung_Button.Font = New Font("Arial", FontGross2, FontStyle.Regular)
                Anmerkung_Button.Size = New Point(Math.Truncate(AntwortBreit * 1.5), Buttonhoch)
                Anmerkung_Button.TextAlign = ContentAlignment.MiddleLeft
                AddHandler Anmerkung_Button.Click, AddressOf Button_Anmerkung_Click
                'Eingabefeld Anmerkung
                Anmerkung_Eingabe = New TextBox
                Anmerkung_Eingabe.Parent = Me
                ' The note input box sits one button height above the note button.
                Anmerkung_Eingabe.Location = New Point(Weiter_Button.Location.X + Weiter_Button.Size.Width + AbstandZwischen, ScreenHoch - 2 * Buttonhoch - Startoben)
                Anmerkung_Eingabe.Size = New Point(AntwortBreit, Buttonhoch)
                Anmerkung_Eingabe.Font = New Font("Arial", FontGross2, FontStyle.Regular)
                Anmerkung_Eingabe.BackColor = FarbeEingabeHinten
                Anmerkung_Eingabe.ForeColor = FarbeVorne
                Anmerkung_Eingabe.Visible = False
                'Label Anmerkung
                Anmerkung_Label = New Label
                Anmerkung_Label.Parent = Me
                ' The note label sits above the continue button, left of the input box.
                Anmerkung_Label.Location = New Point(Weiter_Button.Location.X, ScreenHoch - 2 * Buttonhoch - Startoben)
                Anmerkung_Label.Size = New Point(AntwortBreit, Buttonhoch)
                Anmerkung_Label.Font = New Font("Arial", FontGross2, FontStyle.Regular)
                Anmerkung_Label.ForeColor = FarbeVorne
                key = Streamreader.ReadLine
                key = Streamreader.ReadLine
                Anmerkung_Label.Text = key
                Anmerkung_Label.Visible = False
                key = Streamreader.ReadLine
                key = Streamreader.ReadLine
                ' Caption shown on the note button while a note is being typed.
                FehlerSpeichern = key
                Streamreader.Close()

                '------------------Kopfzeile und SPSS-Syntax schreiben--------------------------------------
                DateiTxt = My.Computer.FileSystem.OpenTextFileWriter(DateiSpeichern, True)
                ' Both files are opened for appending, so if the name already exists the header
                ' and syntax are added after the existing content.
                DateiSPS = My.Computer.FileSystem.OpenTextFileWriter(SPSSpeichern, True)
                DateiTxt.WriteLine("**Data from program OBSERVATION by Jane Doe, 2016.")
                DateiSPS.WriteLine("*SPSS Syntax for input and labelling.")
                DateiSPS.WriteLine("GET DATA  /TYPE=TXT")
                ' The syntax points SPSS at the data file by its absolute path under the current
                ' directory.
                DateiSPS.WriteLine("/FILE=""" & My.Computer.FileSystem.CurrentDirectory & "\" & DateiSpeichern & """")
                DateiSPS.WriteLine("/ENCODING = 'UTF8' ")
                DateiSPS.WriteLine("/DELCASE=LINE")
                ' The data rows use ";" between columns, matching the row builder.
                DateiSPS.WriteLine("/DELIMITERS= "";"" ")
                DateiSPS.WriteLine("/ARRANGEMENT=DELIMITED")
                DateiSPS.WriteLine("/FIRSTCASE=3")
                DateiSPS.WriteLine("/DATATYPEMIN PERCENTAGE=95.0")
                DateiSPS.WriteLine("/VARIABLES=")
                ' key is reused here to build the header line, in the same column order as the
                ' rows from Button_Weiter_Click.
                key = "CountNumber;"
                DateiSPS.WriteLine("CountNumber Auto")
                key = key & NameCode
                DateiSPS.WriteLine("CodeObs Auto")
                For i = 1 To NFragenS
                    Select Case FragenTypS(i)
                        Case 2, 4
                            ' Types 2 and 4 take one column named after the group title with
                            ' spaces changed to underscores.
                            key = key & ";" & Replace(Fragen_GroupS(i).Text, " ", "_")
                            DateiSPS.WriteLine(Replace(Fragen_GroupS(i).Text, " ", "_") & " Auto")
                        Case 1, 3
                            For j = 1 To NAlternativenS(i)
                                ' Types 1 and 3 take one column per alternative, named
                                ' title_alternative, for example "Group size" and "Two adults"
                                ' give Group_size_Two_adults.
                                key = key & ";" & Replace(Fragen_GroupS(i).Text, " ", "_") & "_" & Replace(Fragen_ButtonS(i, j).Text, " ", "_")
                                DateiSPS.WriteLine(Replace(Fragen_GroupS(i).Text, " ", "_") & "_" & Replace(Fragen_ButtonS(i, j).Text, " ", "_") & " Auto")
                            Next
                    End Select
                Next
                ' Observation questions follow the session questions, exactly as in the data rows.
                For i = 1 To NFragen
                    Select Case FragenTyp(i)
                        Case 2, 4
                            key = key & ";" & Replace(Fragen_Group(i).Text, " ", "_")
                            DateiSPS.WriteLine(Replace(Fragen_Group(i).Text, " ", "_") & " Auto")
                        Case 1, 3
                            For j = 1 To NAlternativen(i)
                                key = key & ";" & Replace(Fragen_Group(i).Text, " ", "_") & "_" & Replace(Fragen_Button(i, j).Text, " ", "_")
                                DateiSPS.WriteLine(Replace(Fragen_Group(i).Text, " ", "_") & "_" & Replace(Fragen_Button(i, j).Text, " ", "_") & " Auto")
                            Next
                    End Select
                Next
                DateiTxt.WriteLine(key)
                DateiSPS.WriteLine("/MAP.")
                DateiSPS.WriteLine("EXECUTE.")
                ' Value labels reuse the same variable names as the header: single choice maps
                ' each number to its button text, and multiple choice maps 0 and 1 to No and Yes.
                For i = 1 To NFragenS
                    Select Case FragenTypS(i)
                        Case 2
                            DefinierteVar = Replace(Fragen_GroupS(i).Text, " ", "_")
                            DateiSPS.WriteLine("Value labels " & DefinierteVar)
                            For j = 1 To NAlternativenS(i)
                                DateiSPS.WriteLine(j & " """ & Fragen_ButtonS(i, j).Text & """")
                            Next
                            DateiSPS.WriteLine(".")
                        Case 1, 3
                            For j = 1 To NAlternativenS(i)
                                DefinierteVar = Replace(Fragen_GroupS(i).Text, " ", "_") & "_" & Replace(Fragen_ButtonS(i, j).Text, " ", "_")
                                DateiSPS.WriteLine("Value labels " & DefinierteVar)
                                DateiSPS.WriteLine("0 ""No""")
                                DateiSPS.WriteLine("1 ""Yes""")
                                DateiSPS.WriteLine(".")
                            Next
                        Case 4
                            ' Free-text questions get only an SPSS comment line, because they have
                            ' no value labels.
                            DateiSPS.WriteLine("* " & Fragen_GroupS(i).Text & " Text.")
                    End Select
                Next
                DateiSPS.WriteLine("**Data Info - Variables and Labels.")
                For i = 1 To NFragen
                    Select Case FragenTyp(i)
                        Case 2
                            DefinierteVar = Replace(Fragen_Group(i).Text, " ", "_")
                            DateiSPS.WriteLine("Value labels " & DefinierteVar)
                            For j = 1 To NAlternativen(i)
                                DateiSPS.WriteLine(j & " """ & Fragen_Button(i, j).Text & """ ")
                            Next
                            DateiSPS.WriteLine(".")
                        Case 1, 3
                            For j = 1 To NAlternativen(i)
                                DefinierteVar = Replace(Fragen_Group(i).Text, " ", "_") & "_" & Replace(Fragen_Button(i, j).Text, " ", "_")
                                DateiSPS.WriteLine("value labels " & DefinierteVar)
                                DateiSPS.WriteLine("0 ""No"" ")
                                DateiSPS.WriteLine("1 ""Yes"" ")
                                DateiSPS.WriteLine(".")
                            Next
                        Case 4
                            DateiSPS.WriteLine("* " & Fragen_Group(i).Text & " Text.")
                    End Select
                Next
                DateiSPS.WriteLine("EXECUTE.")
                DateiSPS.Close()
                DateiTxt.Close()
                ' Numbering starts at 1 once the header is in place, and the label shows it
                ' together with the file name.
                NAktuell = 1
                AktuellerDatensatz.Text = DateiSpeichern & "- Observation N# " & NAktuell
            End If
        Else                    'Meldung 'Frage xx nicht beantwortet
            ' The session message uses the session prefix with the title of the last unanswered
            ' session question.
            Fehlt_ButtonS.Text = Fehlt_TextS & Fragen_GroupS(FragenFehlt).Text
            Fehlt_ButtonS.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Measures the screen and sets the layout margins, then builds the session sheet from the
    ''' session file and names the data and syntax files. Without that file the form stays empty.
    ''' </summary>
    Private Sub Form_Grund_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'Die Variablen ScreenBreit , ScreenHoch , AbstandHoch, AbstandBreit, Startlinks, Startoben teilweise neu berechnet.
        'Danach lässt sich die Grösse nur durch Umlegen der Windowsstatus neu bestimmen.
        WindowState = FormWindowState.Maximized
        ' The size is read while maximised and the window is then made normal again, so the
        ' measured maximum can be applied as an explicit size.
        ScreenBreit = Size.Width
        ScreenHoch = Size.Height
        WindowState = FormWindowState.Normal

        Me.Location = New Point(1, 1)
        ' One fortieth of the height is removed; a measured 1000 becomes 1000 - 25 = 975.
        ScreenHoch = ScreenHoch - Math.Truncate(ScreenHoch / 40)
        Size = New Point(ScreenBreit, ScreenHoch)

        ' Margins are fixed fractions: with 1400 by 975 pixels, AbstandBreit is 100, AbstandHoch
        ' 325, Startlinks 33 and Startoben 65.
        AbstandBreit = Math.Truncate(ScreenBreit / 14)
        AbstandHoch = Math.Truncate(ScreenHoch / 3)
        Startlinks = Math.Truncate(AbstandBreit / 3)
        Startoben = Math.Truncate(AbstandHoch / 5)

        Dim i, j, k As Integer


        '-----------------------------------------------session info-----------------------------
        If My.Computer.FileSystem.FileExists(KonfigdateiSession) Then
            Dim key As String
            ' The session file has the same caption-and-value line pattern as the observation
            ' file, but it starts with the device code and has no data label or name code.
            Dim StreamreaderSession = My.Computer.FileSystem.OpenTextFileReader(KonfigdateiSession)
            key = StreamreaderSession.ReadLine
            key = StreamreaderSession.ReadLine
            ' The device code begins the file names and, through CodeDevice, the second column of
            ' every row.
            CodeDevice = StreamreaderSession.ReadLine
            ' The base name is the device code plus year, month, day, hour, minute and second,
            ' each appended as plain decimal text.
            DateiSpeichern = CodeDevice
            DateiSpeichern = DateiSpeichern & Date.Now.Year.ToString
            DateiSpeichern = DateiSpeichern & Date.Now.Month.ToString
            DateiSpeichern = DateiSpeichern & Date.Now.Day.ToString
            DateiSpeichern = DateiSpeichern & Date.Now.Hour.ToString
            DateiSpeichern = DateiSpeichern & Date.Now.Minute.ToString
            DateiSpeichern = DateiSpeichern & Date.Now.Second.ToString

            ' The syntax and data files share one base name and differ only in extension.
            SPSSpeichern = DateiSpeichern & ".sps"
            DateiSpeichern = DateiSpeichern & ".txt"


            '--------------------------------Session_Info--------------------------
            key = StreamreaderSession.ReadLine
            ' FontGrossS sets the session group titles and FontGross2S sets the session buttons
            ' and boxes.
            key = StreamreaderSession.ReadLine
            FontGrossS = Val(key)
            key = StreamreaderSession.ReadLine             '7.2
            key = StreamreaderSession.ReadLine
            FontGross2S = Val(key)                         '7.2
            key = StreamreaderSession.ReadLine
            key = StreamreaderSession.ReadLine
            NFragenS = Val(key)
            key = StreamreaderSession.ReadLine
            ' The gap is one hundred-fortieth of the screen width and is set only here, so the
            ' observation sheet depends on this branch having run.
            AbstandZwischen = Math.Truncate(ScreenBreit / 140)
            ' Same width sharing as on the observation sheet; NFragenS must be at least 1.
            FrageBreit = Math.Truncate((ScreenBreit - AbstandBreit) / NFragenS) - AbstandZwischen
            AntwortBreit = FrageBreit
            For i = 1 To NFragenS
                Fragen_GroupS(i) = New GroupBox
                Fragen_GroupS(i).Parent = Me
                Fragen_GroupS(i).Location = New Point(Startlinks + (FrageBreit + AbstandZwischen) * (i - 1), Startoben)
                key = StreamreaderSession.ReadLine
                Fragen_GroupS(i).Text = key
                Fragen_GroupS(i).Font = New Font("Arial", FontGrossS, FontStyle.Regular)       'hier stand noch eine Variable auf statischen Wert gesetzt
            Next
            '--------------------------------Session_Info end--------------------------
            'An dieser Stelle muss die aktuelle Anzahl der Fragen ermittelt werden vor der Festlegung der Höhe des Fensters
            key = StreamreaderSession.ReadLine
            'Anzahl Alternativen
            k = 0
            ' k is the largest session alternative count and must be at least 1 for the height
            ' division below.
            For i = 1 To NFragenS
                key = StreamreaderSession.ReadLine
                NAlternativenS(i) = Val(key)
                If NAlternativenS(i) > k Then
                    k = NAlternativenS(i)
                End If
            Next
            ' Row height splits the space left below AbstandHoch among the rows of the tallest
            ' question.
            AntwortHoch = Math.Round((ScreenHoch - AbstandHoch) / k)
            If AntwortHoch > AntwortBreit Then
                AntwortBreit = AntwortHoch
            End If        'neu 7.1
            LabelGross.Font = New Font("Arial", FontGross2S, FontStyle.Regular) 'neu 7.2
            ' Here the bottom-button height is the full width of LabelGross after its font is set.
            Buttonhoch = LabelGross.Size.Width
            key = StreamreaderSession.ReadLine
            'Fragentyp einlesen
            For i = 1 To NFragenS
                ' One type line per session question, in the same order as the titles.
                key = StreamreaderSession.ReadLine
                FragenTypS(i) = Val(key)
            Next
            '------------------------------
            For i = 1 To NFragenS
                ' Each session group is as tall as its own alternatives plus the title margin.
                Fragen_GroupS(i).Size = New Point(FrageBreit, NAlternativenS(i) * AntwortHoch + Startoben)
                key = StreamreaderSession.ReadLine
                Select Case FragenTypS(i)
                    Case 1, 2, 3
                        For j = 1 To NAlternativenS(i)
                            Fragen_ButtonS(i, j) = New Button
                            Fragen_ButtonS(i, j).Parent = Fragen_GroupS(i)
                            Fragen_ButtonS(i, j).Location = New Point(1, (Startoben + (j - 1) * AntwortHoch))
                            Fragen_ButtonS(i, j).Size = New Point(AntwortBreit, AntwortHoch)
                            Fragen_ButtonS(i, j).Font = New Font("Arial", FontGross2S, FontStyle.Bold) '2018, Fontgrösse, die schon beim Start eingelesen wurde.
                            Fragen_ButtonS(i, j).BackColor = FarbeHinten
                            Fragen_ButtonS(i, j).ForeColor = FarbeVorne
                            ' Each alternative text follows the question's skipped caption line,
                            ' one line per alternative.
                            key = StreamreaderSession.ReadLine
                            Fragen_ButtonS(i, j).Text = key
                        Next
                        '------------ für Typ 4 Eingabeboxen
                    Case 4
                        Fragen_EingabeS(i) = New TextBox
                        Fragen_EingabeS(i).Parent = Fragen_GroupS(i)
                        Fragen_EingabeS(i).Location = New Point(1, Startoben)
                        Fragen_EingabeS(i).Size = New Point(AntwortBreit - (Math.Truncate(AbstandZwischen / 2)), AntwortHoch)
                        Fragen_EingabeS(i).Font = New Font("Arial", FontGross2S, FontStyle.Regular) 'Neue Fontgrösse
                        Fragen_EingabeS(i).BackColor = FarbeEingabeHinten
                        Fragen_EingabeS(i).ForeColor = FarbeVorne
                        key = StreamreaderSession.ReadLine
                        ' The session text box's initial text comes from the file, but unlike the
                        ' observation sheet it is not kept for a later reset.
                        Fragen_EingabeS(i).Text = key
                End Select
            Next


            '------------------------------
            'Alle AddHandler wurden alternativ verlegt hinter die Erstellung der Objekte, hier jetzt alle zusammen.
            For i = 1 To NFragenS
                ' Handlers are attached only to session choice buttons, and each Tag encodes
                ' question*100+alternative for the decoding in the click handlers.
                For j = 1 To NAlternativenS(i)
                    Select Case FragenTypS(i)
                        Case 1
                            AddHandler Fragen_ButtonS(i, j).Click, AddressOf Button_Antworten_Typ1_Click_Session
                            Fragen_ButtonS(i, j).Tag = i * 100 + j
                        Case 2
                            AddHandler Fragen_ButtonS(i, j).Click, AddressOf Button_Antworten_Alt_Click_Session
                            Fragen_ButtonS(i, j).Tag = i * 100 + j
                        Case 3 '2018, ein Panel weniger mit Farben
                            AddHandler Fragen_ButtonS(i, j).Click, AddressOf Button_Antworten_Typ3_Click_Session
                            Fragen_ButtonS(i, j).Tag = i * 100 + j
                    End Select
                Next
            Next


            'Button "Weiter - Speichern"
            Weiter_ButtonS = New Button
            Weiter_ButtonS.Parent = Me
            ' Centred like the observation sheet's continue button; it is later hidden when the
            ' session is completed.
            Weiter_ButtonS.Location = New Point(Math.Truncate(ScreenBreit / 2) - Math.Truncate(AntwortBreit / 2), ScreenHoch - Buttonhoch - Startoben)
            key = StreamreaderSession.ReadLine           'Lese nächste Zeile
            key = StreamreaderSession.ReadLine           'Lese nächste Zeile
            Weiter_ButtonS.Text = key
            Weiter_ButtonS.Font = New Font("Arial", FontGross2S, FontStyle.Regular)
            Weiter_ButtonS.Size = New Point(AntwortBreit, Buttonhoch)
            ' This handler is the only route to building the observation sheet.
            AddHandler Weiter_ButtonS.Click, AddressOf Button_SessionSheet_Click

            '------------------------------------------ Button Fehlt------------------------------------
            'Button  "Frage noch nicht beantwortet" ,
            Fehlt_ButtonS = New Button
            Fehlt_ButtonS.Parent = Me
            Fehlt_ButtonS.Location = New Point(Startlinks, ScreenHoch - Buttonhoch - Startoben)
            key = StreamreaderSession.ReadLine
            key = StreamreaderSession.ReadLine
            Fehlt_ButtonS.Text = key
            Fehlt_TextS = key
            Fehlt_ButtonS.Font = New Font("Arial", FontGross2S, FontStyle.Regular)
            ' Unlike the observation sheet, this message button is only one answer width wide.
            Fehlt_ButtonS.Size = New Point(AntwortBreit, Buttonhoch)
            Fehlt_ButtonS.TextAlign = ContentAlignment.MiddleLeft
            Fehlt_ButtonS.Visible = False
            ' Shares the hide-on-click handler with the observation sheet's message button.
            AddHandler Fehlt_ButtonS.Click, AddressOf Button_Fehlt_Click
            ' Any lines after the session message caption are not read.
            StreamreaderSession.Close()
            '------------


            AktuellerDatensatz.Text = DateiSpeichern & " - Session Info."
        End If  'end "Session_info"

    End Sub

End Class
