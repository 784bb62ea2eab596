' Loads a table of English strings and their translations from loc.mdb beside the executable when
' the class is built, then rewrites text files in place, swapping each English string for its
' translation in a chosen language. LoadDatabase fills six parallel lists of Paire, one per
' LM_LANG value. LocalizeFile and LocalizeBranch later pick one of these lists by language. A
' missing database leaves the lists empty, so localizing then changes only line endings and
' WEBEXT: blocks. LocalizeBranch walks a directory tree and hands each matching file to
' LocalizeFile.
Option Explicit On

Imports System.Data.OleDb
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Public Class ClassLocalizeProject

    ''' <summary>
    ''' Holds one English source string and the text that replaces it in one language.
    ''' </summary>
    Private Class Paire
        Public m_EN, m_LOC As String
        Public Sub New(ByVal en As String, ByVal loc As String)
            m_EN = en
            m_LOC = loc
        End Sub
    End Class

    Enum LM_LANG As Integer
        ENGLISH
        FRENCH
        SPANISH
        GERMAN
        DUTCH
        VIETNAMESE
    End Enum

    ''' <summary>
    ''' One list per language, kept in the row order of Table1; LocalizeFile reads them with 1-based
    ''' indexes, as Collection requires.
    ''' </summary>
    Private Tab_EN As New Collection
    Private Tab_FR As New Collection
    Private Tab_ES As New Collection
    Private Tab_DE As New Collection
    Private Tab_NL As New Collection
    Private Tab_VIET As New Collection

    ''' <summary>
    ''' Turns each UTF-8 byte of str into its own character through Chr, so é, which is two bytes,
    ''' becomes two characters; written back with Encoding.Default, as LocalizeFile does, these
    ''' characters reproduce the UTF-8 bytes under a single-byte default code page.
    ''' </summary>
    Private Function UTF8Str(str As String) As String
        Dim bytesStr As Byte()
        bytesStr = System.Text.Encoding.UTF8.GetBytes(str)
        Dim newStr As String = ""
        Dim b As Byte
        For Each b In bytesStr
            newStr &= Chr(b)
        Next
        Return newStr
    End Function
    ''' <summary>
    ''' Any exception while opening or reading is swallowed, so rows read before the failure stay in
    ''' the lists and later ones are lost; Finally closes whatever was opened.
    ''' </summary>
    Private Sub LoadDatabase()
        Dim cn As OleDbConnection = Nothing
        Dim cmd As OleDbCommand
        Dim dataReader As OleDbDataReader = Nothing
        Try

            Dim fminfo As New FileInfo(Application.ExecutablePath)
            ' No database, no connection: one that cannot open (Mono has no OleDb) kills the process when finalised.
            If Not File.Exists(fminfo.Directory.FullName & "\loc.mdb") Then Exit Sub
            cn = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + fminfo.Directory.FullName + "\loc.mdb;User Id=admin;Password=;")
            cn.Open()
            cmd = New OleDbCommand("SELECT * FROM Table1", cn)
            dataReader = cmd.ExecuteReader()
            While dataReader.Read()
                ' Column 1 holds the English key, and columns 2 to 7 hold the translations in enum
                ' order; column 0 is not read. A table without the Vietnamese column 7 leaves its
                ' list empty.
                Tab_EN.Add(New Paire(dataReader.GetString(1).Trim(), UTF8Str(dataReader.GetString(2).Trim())))
                Tab_FR.Add(New Paire(dataReader.GetString(1).Trim(), UTF8Str(dataReader.GetString(3).Trim())))
                Tab_ES.Add(New Paire(dataReader.GetString(1).Trim(), UTF8Str(dataReader.GetString(4).Trim())))
                Tab_DE.Add(New Paire(dataReader.GetString(1).Trim(), UTF8Str(dataReader.GetString(5).Trim())))
                Tab_NL.Add(New Paire(dataReader.GetString(1).Trim(), UTF8Str(dataReader.GetString(6).Trim())))
                If dataReader.FieldCount > 7 Then Tab_VIET.Add(New Paire(dataReader.GetString(1).Trim(), UTF8Str(dataReader.GetString(7).Trim())))
            End While
            dataReader.Close()
            cn.Close()


        Catch exp As Exception
        Finally
            If dataReader IsNot Nothing Then dataReader.Close()
            If cn IsNot Nothing Then cn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Overwrites filename with its localized text; a lang outside LM_LANG returns before the file
    ''' is touched.
    ''' </summary>
    Public Sub LocalizeFile(filename As String, lang As LM_LANG)

        Dim c As Collection
        Select Case lang
            Case LM_LANG.ENGLISH
                c = Tab_EN
            Case LM_LANG.FRENCH
                c = Tab_FR
            Case LM_LANG.SPANISH
                c = Tab_ES
            Case LM_LANG.GERMAN
                c = Tab_DE
            Case LM_LANG.DUTCH
                c = Tab_NL
            Case LM_LANG.VIETNAMESE
                c = Tab_VIET
            Case Else
                Exit Sub
        End Select


        ' The file is read and later written in the default ANSI encoding, matching the
        ' byte-per-character strings built by UTF8Str.
        Dim reader As New StreamReader(filename, Encoding.Default)
        Dim lm As String = reader.ReadToEnd()
        reader.Close()
        Dim lm_orig As String = lm
        Dim i As Integer
        ' Keys are replaced case-sensitively across the whole text in table order, so a
        ' translation inserted by an earlier row can itself be matched by a later key.
        For i = 1 To c.Count

            lm_orig = Replace(lm_orig, c(i).m_EN, c(i).m_LOC)

        Next

        ' Splitting on CR leaves each later piece starting with LF when lines end in CRLF; each LF
        ' is turned back into CRLF, so trad rebuilds the text with CRLF endings, and bare LF
        ' breaks also become CRLF.
        Dim mytab() As String = lm_orig.Split(Microsoft.VisualBasic.ChrW(13))
        Dim trad As String = ""
        For i = 0 To UBound(mytab)
            mytab(i) = mytab(i).Replace(vbLf, Chr(13) & Chr(10))
            trad = trad + mytab(i)
            ' Only a WEBEXT: line preceded by CRLF is matched, so one on the first line is not.
            ' After it, a line holding lang's numeric value and three zeros is appended, for
            ' example 1 0 0 0 for FRENCH. The following line is then skipped as the one being
            ' replaced, unless it is a closing brace.
            If mytab(i).StartsWith(Chr(13) & Chr(10) & "WEBEXT:") Then
                trad = trad & Chr(13) & Chr(10) & lang & " 0 0 0"
                If mytab(i + 1) <> Chr(10) & "}" Then
                    i = i + 1
                End If
            End If

        Next


        Dim writer As New StreamWriter(filename, False, Encoding.Default)
        writer.Write(trad)
        writer.Close()

    End Sub

  
    ''' <summary>
    ''' Localizes every file matching filespec in dirName, then recurses depth first into each
    ''' subdirectory; the language switch here only stops an unknown lang early.
    ''' </summary>
    Public Sub LocalizeBranch(dirName As String, filespec As String, lang As LM_LANG)
        Dim c As Collection
        Select Case lang
            Case LM_LANG.ENGLISH
                c = Tab_EN
            Case LM_LANG.FRENCH
                c = Tab_FR
            Case LM_LANG.SPANISH
                c = Tab_ES
            Case LM_LANG.GERMAN
                c = Tab_DE
            Case LM_LANG.DUTCH
                c = Tab_NL
            Case LM_LANG.VIETNAMESE
                c = Tab_VIET
            Case Else
                Exit Sub
        End Select
        Dim filesInfo As FileInfo()
        Dim subDirs As DirectoryInfo()
        'emarre le processus sur le premier travers ici

        Dim dirInfo As DirectoryInfo
        Try
            dirInfo = New DirectoryInfo(dirName)
        Catch exp As Exception
            'on ne traite pas cette erreur
            'car elle remonte sur une boucle si 
            'ici on n'a pas le droit d'accder au rpertoire
            Exit Sub
        End Try

        'Ce test permet savoir si une arborescence parcourir existe ou pas
        If dirInfo.Exists Then
            'si l'arborescence existe
            'tout d'abord, voyons ce qu'elle comporte comme fichier
            filesInfo = dirInfo.GetFiles(filespec)
            If Not (filesInfo Is Nothing) Then
                Dim i As Integer
                For i = 0 To UBound(filesInfo)
                    Me.LocalizeFile(filesInfo(i).FullName, lang)
                Next
                End If
                'ensuite voyons si l'arborescence a des arborescences filles
                'ce sont les subdir
                subDirs = dirInfo.GetDirectories()
                If Not (subDirs Is Nothing) Then
                Dim i As Integer
                For i = 0 To UBound(subDirs)
                    'ici c'est un appel récursif
                    LocalizeBranch(subDirs(i).FullName, filespec, lang)
                Next
                End If
        End If

    End Sub
    ''' <summary>
    ''' Building the object reads the database, so the lists are loaded before any localizing call
    ''' can run.
    ''' </summary>
    Public Sub New()
        Me.LoadDatabase()
    End Sub

End Class
