Imports System.IO
Imports System.Net

''' <summary>
''' Shows the text at a URL (http, https, ftp, file: or a plain file path) as plain read-only text.
''' </summary>
Public Class formBrowser

    Private _url As String = ""
    Private _keyStore As ZALTETIX.Application.KeyStoreCallBack

    ''' <summary>
    ''' Setting it loads the address at once; the loaded text goes to KeyStoreForm.
    ''' </summary>
    Public Property URL() As String
        Get
            Return _url
        End Get
        Set(ByVal value As String)
            Navigate(value)
        End Set
    End Property

    ''' <summary>
    ''' Gets every loaded page's text and address, and Detach when this window closes.
    ''' </summary>
    Public Property KeyStoreForm() As ZALTETIX.Application.KeyStoreCallBack
        Get
            Return _keyStore
        End Get
        Set(ByVal value As ZALTETIX.Application.KeyStoreCallBack)
            _keyStore = value
        End Set
    End Property

    Public ReadOnly Property Content() As String
        Get
            Return txtContent.Text
        End Get
    End Property

    Public Sub Navigate(ByVal address As String)
        _url = If(address, "").Trim()
        txtAddress.Text = _url
        Dim text As String
        Me.Cursor = Cursors.WaitCursor
        Try
            text = LoadText(_url)
        Catch ex As Exception
            ' A failed load shows its reason and hands nothing to the key store.
            txtContent.Text = ex.Message
            Return
        Finally
            Me.Cursor = Cursors.Default
        End Try
        ' Line ends are made CRLF for the text box and for StoreKeys, which splits on CRLF.
        text = text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Replace(vbLf, vbCrLf)
        txtContent.Text = text
        txtContent.Select(0, 0)
        If _keyStore IsNot Nothing Then
            _keyStore.URLChanged(_url)
            _keyStore.StoreKeys(text)
        End If
    End Sub

    Private Shared Function LoadText(ByVal address As String) As String
        Dim target As Uri = Nothing
        If Not Uri.TryCreate(address, UriKind.Absolute, target) Then
            Return File.ReadAllText(address)
        End If
        If target.IsFile Then
            Return File.ReadAllText(target.LocalPath)
        End If
        Using client As New WebClient()
            client.Encoding = System.Text.Encoding.UTF8
            Return client.DownloadString(target)
        End Using
    End Function

    Private Sub txtAddress_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtAddress.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            Navigate(txtAddress.Text)
        End If
    End Sub

    Private Sub formBrowser_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        If _keyStore IsNot Nothing Then
            Dim keyStore As ZALTETIX.Application.KeyStoreCallBack = _keyStore
            _keyStore = Nothing
            keyStore.Detach()
        End If
    End Sub

End Class
