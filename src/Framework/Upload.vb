' File uploads: the upload object of a file field, and the upload folder's functions.
Imports System.IO

Partial Public Class AspNetMaker9_Travel_System_Centralized
    Public Const EW_UPLOAD_ALLOWED_FILE_EXT As String = "gif,jpg,jpeg,bmp,png,doc,xls,pdf,zip"
    Public Const EW_CLIENT_VALIDATE As Boolean = True

    '
    ' The file posted for a field. Action is the choice posted beside it: 1 keep the stored file,
    ' 2 remove it, 3 replace it. Value is the posted file's content, DBNull when none was sent.
    '
    Public Class cUpload
        Public Index As Integer = 0
        Public DbValue As Object = DBNull.Value
        Public Value As Object = DBNull.Value
        Public Action As String = ""
        Public FileName As String = ""
        Public FileSize As Long = 0
        Public Message As String = ""
        Private ReadOnly TblVar As String, FldName As String
        Private Form As cFormObj

        Public Sub New(tblVar As String, fldName As String)
            Me.TblVar = tblVar
            Me.FldName = fldName
        End Sub

        Private ReadOnly Property SessionKey As String
            Get
                Return EW_PROJECT_NAME & "_" & TblVar & "_" & FldName & "_" & Index & "_Upload"
            End Get
        End Property

        Public Sub SetForm(form As cFormObj)
            Me.Form = form
        End Sub

        ' Reads the choice and the file posted for the field
        Public Function UploadFile() As Boolean
            Dim index As Integer = Form.Index
            Form.Index = Me.Index
            Action = Convert.ToString(Form.GetValue("a_" & FldName))
            Dim key As String = If(Me.Index > 0, "x" & Me.Index & "_" & FldName, "x_" & FldName)
            Form.Index = index
            Dim file As HttpPostedFile = HttpContext.Current.Request.Files(key)
            Value = DBNull.Value : FileName = "" : FileSize = 0
            If file IsNot Nothing AndAlso file.FileName <> "" Then
                Dim data(file.ContentLength - 1) As Byte
                file.InputStream.Read(data, 0, data.Length)
                Value = data
                FileName = Path.GetFileName(file.FileName.Replace("\", "/"))
                FileSize = data.Length
            End If
            Return True
        End Function

        Public Sub SaveToSession()
            ew_Session(SessionKey) = New Object() {Action, FileName, FileSize, Value, DbValue}
        End Sub

        Public Sub RestoreFromSession()
            Dim saved As Object() = TryCast(ew_Session(SessionKey), Object())
            If saved Is Nothing Then Return
            Action = CStr(saved(0)) : FileName = CStr(saved(1)) : FileSize = CLng(saved(2)) : Value = saved(3)
        End Sub

        Public Sub RestoreDbFromSession()
            Dim saved As Object() = TryCast(ew_Session(SessionKey), Object())
            If saved IsNot Nothing Then DbValue = saved(4)
        End Sub

        Public Sub RemoveFromSession()
            HttpContext.Current.Session.Remove(SessionKey)
        End Sub

        ' Writes the posted file into the upload folder; without overwrite an existing name is kept
        Public Sub SaveToFile(uploadPath As String, newFileName As String, overwrite As Boolean)
            If IsDBNull(Value) Then Return
            Dim folder As String = ew_UploadPathEx(True, uploadPath)
            Directory.CreateDirectory(folder)
            Dim target As String = Path.Combine(folder, newFileName)
            If overwrite OrElse Not IO.File.Exists(target) Then IO.File.WriteAllBytes(target, CType(Value, Byte()))
        End Sub
    End Class

    ' The upload folder under the site's root: its physical path, or its URL
    Public Shared Function ew_UploadPathEx(physical As Boolean, uploadPath As String) As String
        Dim virtualPath As String = "~/" & uploadPath.TrimStart("/"c)
        If physical Then Return HttpContext.Current.Server.MapPath(virtualPath).TrimEnd("/"c) & "/"
        Return VirtualPathUtility.ToAbsolute(virtualPath)
    End Function

    ' A file name that is not taken yet in the folder: "name(1).ext", "name(2).ext", ...
    Public Shared Function ew_UploadFileNameEx(folder As String, fileName As String) As String
        Dim name As String = Path.GetFileNameWithoutExtension(fileName), ext As String = Path.GetExtension(fileName)
        Dim result As String = fileName
        Dim i As Integer = 0
        While File.Exists(Path.Combine(folder, result))
            i += 1
            result = name & "(" & i & ")" & ext
        End While
        Return result
    End Function

    Public Shared Sub ew_DeleteFile(filePath As String)
        If File.Exists(filePath) Then File.Delete(filePath)
    End Sub

    ' Whether the file's extension is one that may be uploaded; no file passes
    Public Shared Function ew_CheckFileType(fileName As String) As Boolean
        If ew_Empty(fileName) Then Return True
        Dim ext As String = Path.GetExtension(fileName).TrimStart("."c).ToLowerInvariant()
        Return Array.IndexOf(EW_UPLOAD_ALLOWED_FILE_EXT.Split(","c), ext) >= 0
    End Function

    ' An empty value, or a whole number
    Public Shared Function ew_CheckInteger(value As String) As Boolean
        If ew_Empty(value) Then Return True
        Return Regex.IsMatch(value.Trim(), "^[+-]?\d+$")
    End Function

    ' A URL of this site with its scheme and host
    Public Shared Function ew_ConvertFullUrl(url As String) As String
        Return New Uri(HttpContext.Current.Request.Url, url).ToString()
    End Function
End Class
