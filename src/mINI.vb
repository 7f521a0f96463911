''' <summary>
''' Reads and edits a CRLF-delimited INI text file, comparing section headers as whole bracketed
''' lines and keys as the exact text before the first "=". Reads go through GetINIValue, which falls
''' back to GetPrefsValue when the file is absent. Writes go through SetINIValue, which calls
''' CheckAndCreateINISection, EnableINIKey and CheckAndCreateINIKey in that order. The section step
''' only appends to the file, while the key steps read the whole text and rewrite it by deleting and
''' recreating the file, so the file itself is their only shared state. Progress and errors are
''' reported through Msg.
''' </summary>
Module mINI
    Friend Function GetINIValue(ByVal pSection As String, _
                                ByVal pKey As String, _
                                ByVal pFile As String) As String


        ' This stays Nothing when the section or key is absent or reading fails, because the catch
        ' below discards errors.
        Dim mValue As String = Nothing
        If System.IO.File.Exists(pFile) Then
            Dim mLine As String = Nothing
            Dim mSection As String = Nothing

            Try
                Dim sr As IO.StreamReader = System.IO.File.OpenText(pFile)
                While sr.Peek >= 0
                    mLine = sr.ReadLine
                    If mLine.StartsWith("[") And mLine.EndsWith("]") Then
                        mSection = mLine
                    End If
                    ' IndexOf > 0 needs a name before "=". A ";key=" line never matches because
                    ' its name keeps the ";". As in CheckAndCreateINIKey, a blank line does not
                    ' end the section.
                    If mSection = pSection And mLine <> mSection And mLine.IndexOf("="c) > 0 Then
                        ' Only the exact text before the first "=" is compared, with no trimming,
                        ' so "Zoom =1" does not match the key "Zoom".
                        If Split(mLine, "=")(0) = pKey Then
                            ' The loop does not stop here, so if a key repeats in the section, the
                            ' last occurrence wins. The limit of 2 keeps any later "=" in the
                            ' value, so "Path=a=b" gives "a=b".
                            mValue = Split(mLine, "=", 2)(1)
                        End If
                    End If
                End While
                sr.Close()
            Catch ex As Exception
            End Try

        Else
            ' No INI file - Check Registry
            Try
                ' When GetPrefsValue yields Nothing, ToString throws, and the catch turns that
                ' into Nothing, as it does for any lookup failure.
                mValue = GetPrefsValue(pSection, pKey, Nothing).ToString
            Catch ex As Exception
                mValue = Nothing
            End Try
        End If

        Return mValue

    End Function

    Friend Function GetSettingsINIValue(ByVal pKey As String) As String
        ' The brackets are part of the section name because GetINIValue compares whole header
        ' lines.
        Return GetINIValue("[Settings]", pKey, _ini_fixOperaFlash)
    End Function

    Friend Function GetSpecificINIValue(ByVal pKey As String) As String
        ' The section is the selected device name, and the value's <version> and <language> tokens
        ' are filled from the form, with the language lowercased. A key the device lacks gives Nothing.
        Dim mSection As String = "[" + mForm.UAProfDevice.SelectedItem + "]"
        Return GetINIValue(mSection, pKey, _ini_fixOperaFlash)?.Replace("<version>", mForm.OperaVersion.Text).Replace("<language>", mForm.UALanguage.Text.ToLower)
    End Function

    Friend Function SetINIValue(ByVal pSection As String, _
                                ByVal pKey As String, _
                                ByVal pValue As String, _
                                ByVal pFile As String) As Boolean

        Dim mDone As Boolean = False
        If System.IO.File.Exists(pFile) Then
            Dim mOldValue As String = GetINIValue(pSection, pKey, pFile)
            ' VB string equality treats Nothing and "" as equal, so an empty value for a missing
            ' key counts as already set and nothing is written.
            If mOldValue = pValue Then
                Return True
            End If
            ' The section must exist before CheckAndCreateINIKey runs, because that function
            ' inserts a new key right after the section header's text.
            mDone = CheckAndCreateINISection(pSection, pFile)
            If mDone Then
                ' Uncommenting first turns ";key=old" into "key=old", which CheckAndCreateINIKey
                ' then updates. If the line stayed commented, that function would return True on
                ' the ";key" line without writing. EnableINIKey acts on the whole file, not just
                ' this section.
                EnableINIKey(pKey, pFile)
                mDone = CheckAndCreateINIKey(pSection, pKey, pValue, pFile)
            End If
        Else
            ' No INI file
        End If

        Return mDone
    End Function

    ''' <summary>
    ''' Returns True when the header already exists or was appended. A failed read leaves mFound
    ''' False, so the header is still appended.
    ''' </summary>
    Friend Function CheckAndCreateINISection(ByVal pSection As String, ByVal pFile As String) As Boolean

        Dim mFound As Boolean = False
        Dim mLine As String = Nothing

        Try
            Dim sr As IO.StreamReader = System.IO.File.OpenText(pFile)
            While sr.Peek >= 0
                mLine = sr.ReadLine
                If mLine.StartsWith("[") And mLine.EndsWith("]") Then
                    If mLine = pSection Then
                        mFound = True
                        Exit While
                    End If
                End If
            End While
            sr.Close()
        Catch ex As Exception
            Msg("#Se1:" + ex.Message)
        End Try

        If Not mFound Then
            Try
                Dim sw As IO.StreamWriter = System.IO.File.AppendText(pFile)
                ' WriteLine of vbCrLf emits two line breaks, which leaves a blank line before the
                ' new header.
                sw.WriteLine(vbCrLf)
                sw.WriteLine(pSection)
                sw.Close()
                Msg("#Add: " + pSection)
                mFound = True
            Catch ex As Exception
                Msg("#Se2:" + ex.Message)
            End Try
        End If

        Return mFound
    End Function

    ''' <summary>
    ''' Uncomments a key by removing the ";" from every ";key=" in the file, in any section, and
    ''' then recreates the file with the new text.
    ''' </summary>
    Friend Sub EnableINIKey(ByVal pKey As String, ByVal pFile As String)

        Dim mIniText As String = Nothing
        Try
            Dim sr As IO.StreamReader = System.IO.File.OpenText(pFile)
            mIniText = sr.ReadToEnd
            sr.Close()
        Catch ex As Exception
            Msg("#Key: " + ex.Message)
        End Try

        ' The index must be above zero, so a ";key=" at the very start of the file is not enabled.
        If mIniText.IndexOf(";" + pKey + "=") > 0 Then
            Try
                mIniText = mIniText.Replace(";" + pKey + "=", pKey + "=")
                System.IO.File.Delete(pFile)
                Dim sw As IO.StreamWriter = System.IO.File.CreateText(pFile)
                sw.Write(mIniText)
                sw.Close()
                Msg("#On: " + pKey)
            Catch ex As Exception
                Msg(ex.Message)
            End Try
        End If
    End Sub

    Friend Sub DisableINIKey(ByVal pKey As String, ByVal pFile As String)

        Dim mIniText As String = Nothing
        Try
            Dim sr As IO.StreamReader = System.IO.File.OpenText(pFile)
            mIniText = sr.ReadToEnd
            sr.Close()
        Catch ex As Exception
            Msg("#Key: " + ex.Message)
        End Try

        ' Comments out every line that starts with "key=", in any section.
        If mIniText.IndexOf(vbCrLf + pKey + "=") > 0 Then
            ' Because of the CRLF prefix, a key on the file's first line is never matched.
            Try
                mIniText = mIniText.Replace(vbCrLf + pKey + "=", vbCrLf + ";" + pKey + "=")
                System.IO.File.Delete(pFile)
                Dim sw As IO.StreamWriter = System.IO.File.CreateText(pFile)
                sw.Write(mIniText)
                sw.Close()
                Msg("#Off: " + pKey)
            Catch ex As Exception
                Msg(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Sets the key within its section by editing the full text. An unchanged value or a commented
    ''' ";key" line returns True with no write, a differing value is replaced in place, and a
    ''' missing key is inserted. Otherwise it returns True only after the file is rewritten.
    ''' </summary>
    Friend Function CheckAndCreateINIKey(ByVal pSection As String, _
                                         ByVal pKey As String, _
                                         ByVal pValue As String, _
                                         ByVal pFile As String) As Boolean

        Dim mIniText As String = Nothing
        Try
            Dim sr As IO.StreamReader = System.IO.File.OpenText(pFile)
            mIniText = sr.ReadToEnd
            sr.Close()
        Catch ex As Exception
            Msg("#Key: " + ex.Message)
        End Try

        Dim mFound As Boolean = False
        Dim mSection As String = Nothing
        Dim mLine As String = Nothing

        ' Lines split on CRLF. A section runs to the next header.
        Dim mLines As String() = Split(mIniText, vbCrLf)
        Dim mName As String = Nothing
        Dim mValue As String = Nothing
        For Each mLine In mLines
            ' Blank lines are skipped, so they neither match a key nor end the section.
            If mLine.Length > 0 Then
                If mLine.StartsWith("[") And mLine.EndsWith("]") Then
                    mSection = mLine
                End If
                If mSection = pSection And mLine <> mSection And mLine.IndexOf("="c) > 0 Then
                    mName = Split(mLine, "=")(0)
                    mValue = Split(mLine, "=", 2)(1)
                    ' Returning here leaves a commented key untouched. SetINIValue runs
                    ' EnableINIKey first so that an existing commented key is updated instead.
                    If mName = ";" + pKey Then Return True
                    If mName = pKey Then
                        If mValue = pValue Then
                            Return True
                        Else
                            mFound = True
                            Exit For
                        End If
                    End If
                End If
            End If
        Next

        If Not mFound Then
            ' IndexOf finds the first occurrence of the header text, so the new line becomes the
            ' section's first entry: "[Settings]" CRLF "A=1" becomes "[Settings]" CRLF "Key=V"
            ' CRLF "A=1".
            Dim mPos As Integer = mIniText.IndexOf(pSection) + pSection.Length
            mIniText = mIniText.Insert(mPos, vbCrLf + pKey + "=" + pValue)
            Msg("#Add: " + pKey + "=" + pValue)
        Else
            ' Replaces the key's first line after the section header, as found above.
            Dim mPos As Integer = mIniText.IndexOf(vbCrLf + mName + "=", mIniText.IndexOf(pSection)) + vbCrLf.Length
            ' The position skips the line break, and then exactly the old "name=value" length is
            ' removed, so "Zoom=100" loses 8 characters and "Zoom=120" goes in at the same spot.
            mIniText = mIniText.Remove(mPos, (mName + "=" + mValue).Length).Insert(mPos, pKey + "=" + pValue)
            Msg("#Old: " + mName + "=" + mValue)
            Msg("#New: " + pKey + "=" + pValue)
        End If

        ' This is a single non-overlapping pass, so three consecutive CRLFs become two, but four
        ' become three.
        mIniText = mIniText.Replace(vbCrLf + vbCrLf + vbCrLf, vbCrLf + vbCrLf)
        Try
            System.IO.File.Delete(pFile)
            Dim sw As IO.StreamWriter = System.IO.File.CreateText(pFile)
            sw.Write(mIniText)
            sw.Close()
            ' From here on, mFound means the write succeeded rather than that the key was found.
            mFound = True
        Catch ex As Exception
            Msg(ex.Message)
            mFound = False
        End Try

        Return mFound
    End Function

End Module
