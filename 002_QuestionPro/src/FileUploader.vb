Imports System.Net
Imports System.Net.Http
Imports System.Net.Http.Headers

Public Class FileUploader

    Private ReadOnly client As HttpClient

    ' Constructor to initialize the HttpClient with the base URL and credentials
    Public Sub New(baseUrl As String, username As String, password As String)
        ' The handler sends these credentials when the server asks for authentication, instead of
        ' the Windows account's credentials.
        Dim handler As New HttpClientHandler() With {
            .Credentials = New NetworkCredential(username, password),
            .UseDefaultCredentials = False
        }
        ' Initialize the HttpClient with the handler
        client = New HttpClient(handler) With {
            .BaseAddress = New Uri(baseUrl),
            .Timeout = TimeSpan.FromSeconds(30) ' Set a timeout for the requests
        }

        client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue("application/json"))
    End Sub

    ' Dispose method to free up resources
    Public Sub Dispose()
        ' Disposing the client also disposes the handler passed to it.
        client?.Dispose()
    End Sub

    ' Method to upload a file with MultipartFormDataContent (including other form fields)
    Public Async Function UploadFileAsync(filePath As String, endpoint As String) As Task(Of String)
        Try
            If Not IO.File.Exists(filePath) Then
                ' The general handler below catches this and returns "Error: File not found".
                Throw New IO.FileNotFoundException("File not found", filePath)
            End If
            ' Read the file content as a byte array
            Dim fileBytes As Byte() = IO.File.ReadAllBytes(filePath)
            Dim fileName As String = IO.Path.GetFileName(filePath)

            ' Output the base URL and endpoint     
            Debug.WriteLine($"Uploading file: {fileName} to {client.BaseAddress}{endpoint}")

            ' Create the multipart form data content
            Using formData As New MultipartFormDataContent()
                ' Create byte array content for the file
                Dim fileContent As New ByteArrayContent(fileBytes)
                fileContent.Headers.ContentType = New MediaTypeHeaderValue("application/octet-stream")

                ' Add the file part (key "uploadFile" should match the expected field name)
                formData.Add(fileContent, "uploadFile", fileName)

                ' Add other form fields (key-value pairs)
                formData.Add(New StringContent("metadata_value"), "metadata_key")

                ' Make the POST request
                Dim response As HttpResponseMessage = Await client.PostAsync(endpoint, formData)

                ' Check if the request was successful
                If Not response.IsSuccessStatusCode Then
                    Dim errorResponse As String = Await response.Content.ReadAsStringAsync()
                    ' Non-success statuses are raised here so the catch below returns them as an
                    ' "HTTP Error:" string that includes the server's body.
                    Throw New HttpRequestException($"Upload failed with status {response.StatusCode}: {errorResponse}")
                End If

                ' Return the server response (e.g., file URL or metadata)
                Dim responseContent As String = Await response.Content.ReadAsStringAsync()
                Debug.WriteLine($"Server response: {responseContent}") ' Debug the response content
                Return responseContent
            End Using
        Catch ex As HttpRequestException
            Debug.WriteLine($"HTTP Error: {ex.Message}")
            ' Failures are returned rather than thrown, so callers must check for the "HTTP
            ' Error:" or "Error:" prefix, because a successful reply is also a plain string.
            Return $"HTTP Error: {ex.Message}"
        Catch ex As TaskCanceledException
            Debug.WriteLine("Request timed out")
            Return "Error: Request timed out"
        Catch ex As Exception
            Debug.WriteLine($"Error: {ex.Message}")
            Return $"Error: {ex.Message}"
        End Try
    End Function

End Class
