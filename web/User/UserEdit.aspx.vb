Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Web.Security
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Configuration

Partial Public Class User_UserEdit
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Helper whose GetUser result is the user name every query here filters on; OutTime is called
    ''' on it before anything else in Page_Load.
    ''' </summary>
    Dim User_Cookie As New UserSite
    ''' <summary>
    ''' Shared by both handlers: Page_Load fills the form with it and Button1_Click reuses it for
    ''' the password check and the updates, each time on a fresh connection.
    ''' </summary>
    Dim cmd As New SqlClient.SqlCommand
    Dim cmd_Address As New SqlClient.SqlCommand
    ''' <summary>
    ''' Both readers run on one connection, so the address reader must be closed before the profile
    ''' reader is opened.
    ''' </summary>
    Dim reader, reader_Address As SqlClient.SqlDataReader
    Dim i As Integer

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Runs on every request, postbacks included, before the form is filled or saved.
        User_Cookie.OutTime()
        ' Filling only on the first request keeps the user's edits on postback; otherwise the
        ' saved values would overwrite what Button1_Click reads.
        If Not IsPostBack Then
            Dim Atn As New SqlConnection(ConfigurationManager.ConnectionStrings("SQLCONNECTIONSTRING").ToString())
            If Atn.State = ConnectionState.Closed Then
                Atn.Open()
            End If
            cmd.Connection = Atn
            cmd_Address.Connection = Atn
            cmd.CommandText = "select wan_Users.UserID as UserID,PracticeID,PracticeName,AddressID,PracticeSimple,PracticeIntro,PracticeQQ,PracticePhone,PracticeMobile,PracticeEmail,PracticeUrl from wan_Users,wan_Practice where wan_Users.UserID=wan_Practice.UserID and wan_Users.UserName=@UserName"
            ' If(...,"") turns a Nothing user name into an empty string, so the parameter always
            ' has a value and the query just finds no row.
            cmd.Parameters.AddWithValue("@UserName", If(User_Cookie.GetUser(), ""))
            cmd_Address.CommandText = "select * from wan_Address"
            reader_Address = cmd_Address.ExecuteReader()
            Do While reader_Address.Read()
                ' Columns are taken by position from select *, so column 1 is the shown text and
                ' column 0 the value; a change in the table's column order changes the list.
                Me.szqy.Items.Add(New ListItem(reader_Address(1).ToString(), reader_Address(0).ToString()))
            Loop
            reader_Address.Close()
            reader = cmd.ExecuteReader()
            ' With no matching row the text boxes stay empty and userip keeps no value.
            If (reader.Read()) Then
                Me.userid.Text = reader("PracticeID").ToString()
                Me.username.Text = reader("PracticeName").ToString()
                ' Picks the list entry whose value equals the stored AddressID; if none matches,
                ' the list keeps its default selection.
                For i = 0 To szqy.Items.Count - 1
                    If CInt(szqy.Items(i).Value) = CInt(reader("AddressID").ToString()) Then
                        szqy.SelectedIndex = i
                        Exit For
                    End If
                Next
                Me.dlbjs.Text = reader("PracticeSimple").ToString()
                Me.xijs.Text = reader("PracticeIntro").ToString()
                Me.oicq.Text = reader("PracticeQQ").ToString()
                Me.dianhua.Text = reader("PracticePhone").ToString()
                Me.shouji.Text = reader("PracticeMobile").ToString()
                Me.youjian.Text = reader("PracticeEmail").ToString()
                Me.uptu.Text = reader("PracticeUrl").ToString()
                ' The hidden field carries wan_Users.UserID to the postback, where the password
                ' update uses it as a number.
                Me.userip.Value = reader("UserID").ToString()
            End If
            reader.Close()
            If Atn.State = ConnectionState.Open Then
                Atn.Close()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Reads and filters the form, optionally replaces the picture with a thumbnail, then either
    ''' changes the password and the profile together or the profile alone, and reports the outcome
    ''' through a redirect.
    ''' </summary>
    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Str As String = "<,>,'"
        ' Arr holds the three single characters "<", ">" and "'" that the loop below strips.
        Dim Arr As Object = Split(Str, ",")
        Dim i As Integer
        Dim PlainPws, UserPws, UserOldPws, Practice_ID, Practice_Tel, Practice_Simple, Practice_Adress, Practice_Qq, Practice_Mobile, Practice_Intro, Practice_Email, Practice_Url As String
        ' Replace gives Nothing for an empty field: & "" keeps it "" for the NOT NULL profile columns.
        ' Each pass filters the result of the one before, so every character in Str is removed. The
        ' passwords (hashed, and typed unfiltered at login) and the intro (the rich-text editor's HTML)
        ' keep their angle brackets and lose only the quote.
        Practice_ID = userid.Text.Trim : Practice_Adress = szqy.SelectedValue.Trim
        Practice_Simple = dlbjs.Text.Trim : Practice_Qq = oicq.Text.Trim : Practice_Tel = dianhua.Text.Trim
        Practice_Mobile = shouji.Text.Trim : Practice_Email = youjian.Text.Trim : Practice_Url = uptu.Text.Trim
        For i = LBound(Arr) To UBound(Arr)
            UserPws = Replace(xmm.Text.Trim, Arr(i), "")
            UserOldPws = Replace(jiumm.Text.Trim, Arr(i), "")
            Practice_ID = Replace(Practice_ID, Arr(i), "")
            Practice_Adress = Replace(Practice_Adress, Arr(i), "")
            Practice_Simple = Replace(Practice_Simple, Arr(i), "") & ""
            Practice_Intro = Replace(xijs.Text.Trim, Arr(i), "") & ""
            Practice_Qq = Replace(Practice_Qq, Arr(i), "") & ""
            Practice_Tel = Replace(Practice_Tel, Arr(i), "") & ""
            Practice_Mobile = Replace(Practice_Mobile, Arr(i), "") & ""
            Practice_Email = Replace(Practice_Email, Arr(i), "") & ""
            Practice_Url = Replace(Practice_Url, Arr(i), "") & ""
        Next

        ' The upload branch runs only when the URL box contains ":\" and a file was posted;
        ' otherwise Practice_Url keeps the typed text.
        If InStr(Practice_Url, ":\") <= 0 OrElse userup.PostedFile.FileName = "" Then
        Else
            Dim strImageType As String = "image/pjpeg,image/jpeg,image/gif,image/bmp,image/x-png,image/png"
            Dim arrImageType As Object = Split(strImageType, ",")
            Dim FileOK As Boolean = False
            For i = LBound(arrImageType) To UBound(arrImageType)
                ' ContentType comes from the browser and is compared exactly, so both this check
                ' and the extension check below must pass.
                If userup.PostedFile.ContentType = arrImageType(i) Then
                    FileOK = True
                    Exit For
                End If
            Next
            ' The saved file keeps the client's extension, so only image extensions are taken.
            If Array.IndexOf(New String() {".jpg", ".jpeg", ".gif", ".bmp", ".png"}, LCase(Path.GetExtension(userup.PostedFile.FileName))) < 0 Then FileOK = False
            If FileOK Then
                Dim random As New Random()
                Dim filename As String = ""
                filename = Right(userup.PostedFile.FileName, Len(userup.PostedFile.FileName) - InStrRev(userup.PostedFile.FileName, "\"))
                ' The earlier assignment is replaced here. The name is built from the year, the
                ' month and day padded to two digits, the hour, minute, second and millisecond
                ' unpadded, and a random 1000–9998, so its length varies.
                filename = System.DateTime.Now.Year
                filename &= Right("00" & System.DateTime.Now.Month, 2)
                filename &= Right("00" & System.DateTime.Now.Day, 2)
                filename &= System.DateTime.Now.Hour
                filename &= System.DateTime.Now.Minute
                filename &= System.DateTime.Now.Second
                filename &= System.DateTime.Now.Millisecond
                filename &= random.Next(1000, 9999)
                ' Keeps the dot and everything after the last dot: for "a.b.png" the length is 7
                ' and the last dot is at 4, so Right takes 7-4+1=4 characters, ".png".
                filename &= Right(userup.PostedFile.FileName, Len(userup.PostedFile.FileName) - InStrRev(userup.PostedFile.FileName, ".") + 1)
                ' The stored path points at the x_ thumbnail, the only file left once the
                ' full-size upload is deleted below.
                Practice_Url = "\Picture\x_" & filename

                Dim thumbnailPath As String = Server.MapPath("../Picture/x_") & filename
                filename = Server.MapPath("../Picture/") & filename
                Response.Write(filename)
                ' The full-size upload is saved without the prefix, resized into the x_ file, then
                ' removed.
                userup.PostedFile.SaveAs(filename)
                MakeThumbnail(filename, thumbnailPath, 340, 340)
                ' This delete needs MakeThumbnail to have disposed its image first, because
                ' Image.FromFile keeps the file open until then.
                System.IO.File.Delete(filename)
            End If
        End If




        Dim Atn As New SqlConnection(ConfigurationManager.ConnectionStrings("SQLCONNECTIONSTRING").ToString())
        If Atn.State = ConnectionState.Closed Then
            Atn.Open()
        End If
        cmd.Connection = Atn
        ' A blank old-password box skips the password change and saves only the profile,
        ' redirecting with id=3.
        If UserOldPws <> "" Then
            PlainPws = UserPws
            Dim users As New Users
            UserOldPws = users.Encrypt(UserOldPws)
            UserPws = users.Encrypt(UserPws)
            cmd.CommandText = "select * from wan_Users where Password=@Password and UserName=@UserName"
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@Password", If(UserOldPws, ""))
            cmd.Parameters.AddWithValue("@UserName", If(User_Cookie.GetUser(), ""))
            ' The new password is stored only if a row matches both the hashed old password and
            ' the signed-in user name.
            reader = cmd.ExecuteReader()
            If (reader.Read()) Then
                ' Closed before the same command and connection run the updates.
                reader.Close()
                ' CInt accepts only a numeric hidden field, so only digits are joined into the
                ' SQL.
                cmd.CommandText = "update wan_Users set Password=@Password where UserID=" & CInt(userip.Value) & " and UserName=@UserName"
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@Password", If(UserPws, ""))
                cmd.Parameters.AddWithValue("@UserName", If(User_Cookie.GetUser(), ""))
                cmd.ExecuteNonQuery()
                ' The IDs pass through CInt before being joined in, and the subquery limits the
                ' update to a practice owned by the signed-in user name.
                cmd.CommandText = "update wan_Practice set AddressID=" & CInt(Practice_Adress) & ",PracticeSimple=@PracticeSimple,PracticeIntro=@PracticeIntro,PracticeQQ=@PracticeQQ,PracticePhone=@PracticePhone,PracticeMobile=@PracticeMobile,PracticeEmail=@PracticeEmail,PracticeUrl=@PracticeUrl  where PracticeID=" & CInt(Practice_ID) & " and UserID in (select UserID from wan_Users where UserName=@UserName)"
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@UserName", If(User_Cookie.GetUser(), ""))
                cmd.Parameters.AddWithValue("@PracticeSimple", Practice_Simple)
                cmd.Parameters.AddWithValue("@PracticeIntro", Practice_Intro)
                cmd.Parameters.AddWithValue("@PracticeQQ", Practice_Qq)
                cmd.Parameters.AddWithValue("@PracticePhone", Practice_Tel)
                cmd.Parameters.AddWithValue("@PracticeMobile", Practice_Mobile)
                cmd.Parameters.AddWithValue("@PracticeEmail", Practice_Email)
                cmd.Parameters.AddWithValue("@PracticeUrl", Practice_Url)
                cmd.ExecuteNonQuery()
                ' Holds the filtered new password, before hashing, in session state under "mm".
                Session("mm") = PlainPws
                ' False lets the method go on to the connection close at the end instead of ending
                ' the response here.
                Response.Redirect("UserErr.aspx?id=2", False)
            Else
                Response.Redirect("UserErr.aspx?id=1", False)
            End If


        Else
            ' Same profile update as the password branch, without touching wan_Users.
            cmd.CommandText = "update wan_Practice set AddressID=" & CInt(Practice_Adress) & ",PracticeSimple=@PracticeSimple,PracticeIntro=@PracticeIntro,PracticeQQ=@PracticeQQ,PracticePhone=@PracticePhone,PracticeMobile=@PracticeMobile,PracticeEmail=@PracticeEmail,PracticeUrl=@PracticeUrl  where PracticeID=" & CInt(Practice_ID) & " and UserID in (select UserID from wan_Users where UserName=@UserName)"
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@UserName", If(User_Cookie.GetUser(), ""))
            cmd.Parameters.AddWithValue("@PracticeSimple", Practice_Simple)
            cmd.Parameters.AddWithValue("@PracticeIntro", Practice_Intro)
            cmd.Parameters.AddWithValue("@PracticeQQ", Practice_Qq)
            cmd.Parameters.AddWithValue("@PracticePhone", Practice_Tel)
            cmd.Parameters.AddWithValue("@PracticeMobile", Practice_Mobile)
            cmd.Parameters.AddWithValue("@PracticeEmail", Practice_Email)
            cmd.Parameters.AddWithValue("@PracticeUrl", Practice_Url)
            cmd.ExecuteNonQuery()
            Response.Redirect("UserErr.aspx?id=3", False)
        End If
        ' Reached after either redirect because both pass False.
        If Atn.State = ConnectionState.Open Then
            Atn.Close()
        End If

    End Sub

    'img 图片 width宽度 height高度
    Public Sub MakeThumbnail(ByVal originalImagePath As String, ByVal thumbnailPath As String, ByVal width As Integer, ByVal height As Integer)
        ' The source file stays open until the Dispose call below.
        Dim originalImage As System.Drawing.Image = System.Drawing.Image.FromFile(originalImagePath)
        Dim towidth As Integer = width
        Dim toheight As Integer = height
        Dim x As Integer = 0
        Dim y As Integer = 0
        Dim ow As Integer = originalImage.Width
        Dim oh As Integer = originalImage.Height
        ' The height argument is replaced, so the thumbnail is always width pixels wide and keeps
        ' the source's shape: 1000x750 at width 340 gives 340*750/1000 = 255, so 340x255.
        toheight = CInt(originalImage.Height * width / originalImage.Width)
        'New一个Bitmap对象 
        Dim bitmap As New System.Drawing.Bitmap(towidth, toheight)
        '由bitmap创建Graphics对象 
        Dim g As Graphics = Graphics.FromImage(bitmap)
        '设置插补模式
        g.InterpolationMode = InterpolationMode.High
        '设置图片解析度
        g.SmoothingMode = SmoothingMode.HighQuality
        '設置背景色
        g.Clear(Color.Transparent)
        '将原始图片缩放绘制为缩略图 
        g.DrawImage(originalImage, New Rectangle(0, 0, towidth, toheight), New Rectangle(x, y, ow, oh), GraphicsUnit.Pixel)
        '将缩略图保存到 thumbnailPath
        bitmap.Save(thumbnailPath)

        ' Releasing the source image here lets the caller delete the file right after this call
        ' returns.
        originalImage.Dispose()
        g.Dispose()
    End Sub

End Class
