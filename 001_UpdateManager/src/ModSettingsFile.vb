Imports System.IO

''' <summary>
''' Typed settings kept in a text file, one "Key=Value" line each, lines separated by CRLF. Row
''' Index of the array holds the entries of one file.
''' </summary>
Public Module ModSettingsFile

    Public Enum EnumSettingsType
        Str
        Int
        Bool
        Font
        Color
    End Enum

    Public Structure StructSettings
        Dim Key As String
        Dim Type As EnumSettingsType
        Dim Int As Integer
        Dim Str As String
        Dim Bool As Boolean
        Dim Font As Font
        Dim Color As Color
    End Structure

    ''' <summary>
    ''' Sets entry Field of row Index: its key is the enum member's name and Value its default.
    ''' </summary>
    Public Sub SettingsField(ByVal Index As Integer, ByVal Settings(,) As StructSettings, ByVal Field As [Enum], ByVal Type As EnumSettingsType, ByVal Value As Object)
        With Settings(Index, Convert.ToInt32(Field))
            .Key = Field.ToString
            .Type = Type
            Select Case Type
                Case EnumSettingsType.Font : .Font = Value
                Case EnumSettingsType.Color : .Color = Value
                Case Else
                    .Str = CStr(Value)
                    If Type <> EnumSettingsType.Str Then .Int = CInt(Value)
                    If Type = EnumSettingsType.Bool Then .Bool = CBool(Value)
            End Select
        End With
    End Sub

    Private Function SettingsFileRead(ByVal File As String) As Dictionary(Of String, String)
        Dim Values As New Dictionary(Of String, String)
        If IO.File.Exists(File) Then
            For Each Line In IO.File.ReadAllText(File).Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim Value As String = String.Empty
                Dim Key As String = Truncate(Line, "=", Value)
                Values(Key) = Value
            Next
        End If
        Return Values
    End Function

    ''' <summary>
    ''' Fills each keyed entry of row Index from File; entries the file lacks keep their values.
    ''' </summary>
    Public Sub SettingsRead(ByVal Index As Integer, ByVal File As String, ByVal Settings(,) As StructSettings)
        Dim Values = SettingsFileRead(File)
        For Ix = 0 To Settings.GetUpperBound(1)
            With Settings(Index, Ix)
                If .Key <> "" AndAlso Values.ContainsKey(.Key) Then
                    .Str = Values(.Key)
                    Select Case .Type
                        Case EnumSettingsType.Int : .Int = CInt(Val(.Str))
                        Case EnumSettingsType.Bool : .Bool = (.Str = True.ToString)
                        Case EnumSettingsType.Font : .Font = New FontConverter().ConvertFromInvariantString(.Str)
                        Case EnumSettingsType.Color : .Color = ColorTranslator.FromHtml(.Str)
                    End Select
                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' Writes the keyed entries of row Index into File, keeping the other lines already there.
    ''' </summary>
    Public Sub SettingsSave(ByVal Index As Integer, ByVal File As String, ByVal Settings(,) As StructSettings)
        Dim Values = SettingsFileRead(File)
        For Ix = 0 To Settings.GetUpperBound(1)
            With Settings(Index, Ix)
                If .Key <> "" Then
                    Select Case .Type
                        Case EnumSettingsType.Int : Values(.Key) = .Int.ToString
                        Case EnumSettingsType.Bool : Values(.Key) = .Bool.ToString
                        Case EnumSettingsType.Font : Values(.Key) = New FontConverter().ConvertToInvariantString(.Font)
                        Case EnumSettingsType.Color : Values(.Key) = ColorTranslator.ToHtml(.Color)
                        Case Else : Values(.Key) = .Str
                    End Select
                End If
            End With
        Next
        IO.File.WriteAllText(File, String.Join(vbCrLf, Values.Select(Function(Kv) Kv.Key & "=" & Kv.Value)) & vbCrLf)
    End Sub

End Module
