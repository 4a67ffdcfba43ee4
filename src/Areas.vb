Imports System.Data.OleDb

' Locations of telephone numbers, read from Areas.lib (tables Country and Area) in the
' application folder. A location packet holds Country\<field> and Area\<field> for every field of
' the two rows, and LocationArea: the area code as dialled at home ("020" for Area Code "4420").
Module Areas

    ''' <summary>
    ''' "Loc" &amp; area Id: the locations AddLocation has loaded.
    ''' </summary>
    Public gLocations As New dbPacket("Locations")
    Dim m_LocConn As New OleDbConnection

    Public Sub AddLocation(ByVal lId As Long)
        On Error GoTo ErrHandler

        If gLocations.HasSubPacket("Loc" & lId) Then Exit Sub
        Dim xLocation As New dbPacket("Loc" & lId)
        ReadRow(xLocation, "Area", "SELECT * FROM Area where Id=?", lId, Nothing)
        If Not xLocation.HasValue("Area\Id") Then Exit Sub
        ReadRow(xLocation, "Country", "SELECT * FROM Country where Id=?", xLocation.Value("Area\CountryId"), Nothing)
        SetLocationArea(xLocation)
        gLocations.SubPacket("Loc" & lId, True) = xLocation
        Exit Sub
ErrHandler:
        DealError(Err.Description & "  @  Areas.AddLocation")
        Resume Next
    End Sub

    ''' <summary>
    ''' sTel in international form, with or without "+". The country is the one whose Code is the
    ''' longest start of the number, and the area likewise among that country's areas. A number
    ''' in no known area has no Area\Id.
    ''' </summary>
    Public Function GetLocationFromTel(ByVal sTel As String) As dbPacket
        On Error GoTo ErrHandler

        Dim xLocation As New dbPacket("Location")
        sTel = Digits(sTel)
        ReadRow(xLocation, "Country", "SELECT * FROM Country", Nothing, sTel)
        If xLocation.HasValue("Country\Id") Then
            ReadRow(xLocation, "Area", "SELECT * FROM Area where CountryId=?", xLocation.Value("Country\Id"), sTel)
            SetLocationArea(xLocation)
        End If
        Return xLocation
ErrHandler:
        DealError(Err.Description & "  @  Areas.GetLocationFromTel")
        Resume Next
    End Function

    ''' <summary>
    ''' sTel as dialled or shown, read with the access codes of the home area lLocationId: "+" or the
    ''' international access code come before a country code, the national (std) access code before
    ''' an area code; up to 8 digits without either are a number in the home area (not in Italy), more
    ''' are a national number, unless the home country has no std access code (the US, Russia) and
    ''' they already begin with its code and a known area. With bDisplay, DisplayTel (national form
    ''' at home, "+" form abroad) and DisplayName (the area, and abroad the country) are set too.
    ''' </summary>
    Public Function GetLocation(ByVal sTel As String, ByVal lLocationId As Long, Optional ByVal bDisplay As Boolean = True) As dbPacket
        On Error GoTo ErrHandler

        AddLocation(lLocationId)
        Dim xHome As dbPacket = gLocations.SubPacket("Loc" & lLocationId)
        Dim sHome As String = xHome.Value("Country\Code")
        Dim sIntl As String = xHome.Value("Country\InternationalAccess")
        Dim sStd As String = xHome.Value("Country\StdAccess")
        Dim sFull As String = Digits(sTel)
        If Left(Trim(sTel), 1) = "+" Or Len(sHome) = 0 Then
        ElseIf Len(sIntl) > 0 And Left(sFull, Len(sIntl)) = sIntl Then
            sFull = Mid(sFull, Len(sIntl) + 1)
        ElseIf Len(sStd) > 0 And Left(sFull, Len(sStd)) = sStd Then
            sFull = sHome & Mid(sFull, Len(sStd) + 1)
        ElseIf Len(sFull) <= 8 And sHome <> "39" Then
            sFull = xHome.Value("Area\Code", sHome) & sFull
        ElseIf Len(sStd) > 0 Or Left(sFull, Len(sHome)) <> sHome Or Not GetLocationFromTel(sFull).HasValue("Area\Id") Then
            sFull = sHome & sFull
        End If

        Dim xLocation As dbPacket = GetLocationFromTel(sFull)
        If bDisplay And xLocation.HasValue("Country\Id") Then
            Dim sCode As String = xLocation.Value("Country\Code")
            Dim sName As String = xLocation.Value("Country\Name")
            Dim sArea As String = Mid(xLocation.Value("Area\Code"), Len(sCode) + 1)
            Dim sNumber As String = Trim(sArea & " " & Mid(sFull, Len(sCode & sArea) + 1))
            If sCode = sHome Then
                sStd = xLocation.Value("Country\StdAccess")
                xLocation.Value("DisplayTel") = IIf(sStd = "1", "", sStd) & sNumber
                If xLocation.HasValue("Area\Name") Then sName = xLocation.Value("Area\Name")
            Else
                xLocation.Value("DisplayTel") = "+" & sCode & " " & sNumber
                If xLocation.HasValue("Area\Name") Then sName = xLocation.Value("Area\Name") & ", " & sName
            End If
            xLocation.Value("DisplayName") = sName
        End If
        Return xLocation
ErrHandler:
        DealError(Err.Description & "  @  Areas.GetLocation")
        Resume Next
    End Function

    ''' <summary>
    ''' sDest begins with "+". A national access code written after the country code ("+44 (0)20…",
    ''' "+44 020…") is dropped when the number then falls in a known area. Returns "+" and the digits.
    ''' </summary>
    Public Function FixInternational(ByVal sDest As String) As String
        On Error GoTo ErrHandler

        Dim sTel As String = Digits(sDest)
        Dim xLocation As dbPacket = GetLocationFromTel(sTel)
        Dim sCode As String = xLocation.Value("Country\Code")
        Dim sStd As String = xLocation.Value("Country\StdAccess")
        If Len(sCode) > 0 And Len(sStd) > 0 And Not xLocation.HasValue("Area\Id") And Mid(sTel, Len(sCode) + 1, Len(sStd)) = sStd Then
            If GetLocationFromTel(sCode & Mid(sTel, Len(sCode & sStd) + 1)).HasValue("Area\Id") Then
                sTel = sCode & Mid(sTel, Len(sCode & sStd) + 1)
            End If
        End If
        Return "+" & sTel
ErrHandler:
        DealError(Err.Description & "  @  Areas.FixInternational")
        Resume Next
    End Function

    ' The area code as the configuration controls show it: the country's std access code (none
    ' for "1") and the area Code without the country Code.
    Private Sub SetLocationArea(xLocation As dbPacket)
        On Error GoTo ErrHandler

        If Not xLocation.HasValue("Area\Id") Then Exit Sub
        Dim sStd As String = xLocation.Value("Country\StdAccess")
        Dim sCode As String = xLocation.Value("Country\Code")
        xLocation.Value("LocationArea") = IIf(sStd = "1", "", sStd) & Mid(xLocation.Value("Area\Code"), Len(sCode) + 1)
        Exit Sub
ErrHandler:
        DealError(Err.Description & "  @  Areas.SetLocationArea")
        Resume Next
    End Sub

    ' Copies into xLocation\sName the fields of the row of sSQL (vId its parameter, if any) whose
    ' Code is the longest start of sTel, or of its first row when sTel is Nothing.
    Private Sub ReadRow(xLocation As dbPacket, sName As String, sSQL As String, vId As Object, sTel As String)
        On Error GoTo ErrHandler

        If m_LocConn.State = ConnectionState.Closed Then
            If Environment.Is64BitProcess Then
                m_LocConn.ConnectionString = "Provider=Microsoft.Ace.Oledb.12.0;Mode=Read;Data source=" & My.Application.Info.DirectoryPath & "\Areas.lib"
            Else
                m_LocConn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Mode=Read;Data source=" & My.Application.Info.DirectoryPath & "\Areas.lib"
            End If
            m_LocConn.Open()
        End If
        Dim xCommand As New OleDbCommand(sSQL, m_LocConn)
        If vId IsNot Nothing Then xCommand.Parameters.AddWithValue("Id", vId)
        Dim xReader As OleDbDataReader = xCommand.ExecuteReader
        If xReader Is Nothing Then Exit Sub
        Dim sBest As String = Nothing
        While xReader.Read
            Dim sCode As String = xReader("Code") & ""
            If sTel Is Nothing Or (Len(sCode) > Len(sBest) And Left(sTel, Len(sCode)) = sCode) Then
                sBest = sCode
                For i As Integer = 0 To xReader.FieldCount - 1
                    xLocation.Value(sName & "\" & xReader.GetName(i)) = xReader(xReader.GetName(i))
                Next
                If sTel Is Nothing Then Exit While
            End If
        End While
        xReader.Close()
        Exit Sub
ErrHandler:
        DealError(Err.Description & "  @  Areas.ReadRow")
        Resume Next
    End Sub

    Private Function Digits(ByVal sTel As String) As String
        Digits = ""
        For Each c As Char In sTel & ""
            If InStr("0123456789", c) > 0 Then Digits &= c
        Next
    End Function

End Module
