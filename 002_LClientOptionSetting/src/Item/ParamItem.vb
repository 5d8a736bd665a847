' Holds one named item parsed from "Name#Params" text. Params is a pipe-separated list of entries,
' each either key=value or a bare flag. A separate Texts string uses the same format, and both are
' read and written through the same two private helpers. Keys match without regard to case, and a
' bare flag reads as "True". A pipe inside a value is stored as "\~" and turned back on read.
Namespace Item
Public Class ParamItem
    Public Name As String
    Public Params As String
    Public Texts As String = String.Empty
    Public Parent As ParamSection
    ''' <summary>
    ''' This is the 1-based position of the first item in the parent's Items with the same Name, so
    ''' duplicate names report the earlier position. It is 0 when there is no parent or no match.
    ''' </summary>
    Public ReadOnly Property Index() As Integer
        Get
            Dim i As Integer
            If Me.Parent Is Nothing = False Then
                For Each Itm As ParamItem In Parent.Items
                    i += 1
                    If Itm.Name = Me.Name Then : Return i : End If
                Next
            End If
            Return 0
        End Get
    End Property
    '------------------------------------------------------
    'コンストラクター(アイテム名とパラメータの値
    'Name#Params
    '------------------------------------------------------
    Public Sub New(ByVal itemText As String)
        Dim i As Integer
        ' The text splits at the first '#'. For example, "Font#size=12|bold" gives Name "Font" and
        ' Params "size=12|bold". Text without '#' gives empty Params.
        i = itemText.IndexOf("#")
        If i >= 0 Then
            Me.Name = itemText.Substring(0, i)
            Me.Params = itemText.Substring(i + 1)
        Else
            Me.Name = itemText
            Me.Params = String.Empty
        End If
    End Sub
    '------------------------------------------------------
    'コンストラクター(アイテム名とパラメータの値
    'Name#Params
    '------------------------------------------------------
    Public Sub New(ByVal name As String, ByVal params As String)
        Me.Name = name
        Me.Params = params
    End Sub
    '------------------------------------------------------
    '指定されたパラメーターの値を取得します
    '既定値("";String.Empty)を指定する事で
    'パラメータが存在しない場合の戻り値を指定する事が出来ます
    '取得出来ない場合は指定された値を返します
    '------------------------------------------------------
    Public Function GetParam(ByVal prmName As String, ByVal defValue As String) As String
        Dim ret As String
        ret = Me.GetParam(prmName)
        ' An empty result means either a missing key or an entry written as "key=", and both fall
        ' back to defValue. A bare flag reads as "True" and never falls back.
        If ret = String.Empty Then ret = defValue
        Return ret
    End Function
    '------------------------------------------------------
    '指定されたパラメーターの値を取得します
    'パラメーターが存在しないか値未設定の場合String.Emptyを返します
    '------------------------------------------------------
    Public Function GetParam(ByVal prmName As String) As String
        Dim ret As String
        ' "name" in any case reads the Name field, so an entry called name in Params can't be read
        ' this way.
        If prmName.ToLower = "name" Then
            ret = Me.Name
        Else
            ret = z_GetParamsValue(Me.Params, prmName)
        End If
        Return ret
    End Function
    '------------------------------------------------------
    '指定されたパラメーターがTrueかどうか返します
    '指定されたパラメーターがTrue出ない場合及び
    '指定されたパラメーターの値が設定されていない場合
    '又は指定されたキーが存在しない場合False
    '------------------------------------------------------
    Public Function IsTrue(ByVal prmName As String) As Boolean
        Dim s As String
        ' Only the exact text "True" counts as true, which comes either from a bare flag or from
        ' "key=True".
        s = z_GetParamsValue(Me.Params, prmName)
        If s = "True" Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function SetParam(ByVal prmNameValue As String) As Boolean
        Dim prmName As String
        Dim prmValue As String
        Dim i As Integer
        i = prmNameValue.IndexOf("=")
        ' The split needs at least one character before '='. Text without '=' becomes a key with
        ' an empty value, which deletes that key.
        If i > 0 Then
            prmName = prmNameValue.Substring(0, i)
            prmValue = prmNameValue.Substring(i + 1)
        Else
            prmName = prmNameValue
            prmValue = String.Empty
        End If
        Return Me.SetParam(prmName, prmValue)
    End Function
    '------------------------------------------------------
    '指定されたパラメーターに値を設定します
    'Value=Nullの場合は設定自体を削除し、
    '又はTrueの場合は値を持たない形で設定します
    '------------------------------------------------------
    Public Function SetParam(ByVal prmName As String, ByVal value As String) As Boolean
        ' As in GetParam, "name" renames the item instead of touching Params. Every call returns
        ' True.
        If prmName.ToLower = "name" Then
            Me.Name = value
        Else
            z_SetParamsValue(Me.Params, prmName, value)
        End If
        Return True
    End Function

    Public Function GetTexts(ByVal prmName As String) As String
        Return z_GetParamsValue(Me.Texts, prmName)
    End Function

    Public Function IsTrueTexts(ByVal prmName As String) As Boolean
        Dim s As String
        s = z_GetParamsValue(Me.Texts, prmName)
        If s = "True" Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function SetTexts(ByVal prmName As String, ByVal value As String) As Boolean
        z_SetParamsValue(Me.Texts, prmName, value)
        Return True
    End Function

    Public Overrides Function ToString() As String
        ' This rebuilds the constructor's "Name#Params" form, but Texts is not included.
        Return Me.Name & "#" & Me.Params
    End Function


    Private Function z_GetParamsValue(ByVal paramsText As String, ByVal prmName As String) As String
        Dim prms() As String
        Dim prm As String
        Dim i As Integer
        Dim ret As String = String.Empty
        prmName = prmName.ToLower
        ' For key=value entries the first match wins and the loop stops. A matching bare flag does
        ' not stop the loop, so with "a|a=5" a later "a=5" gives "5".
        prms = paramsText.Split(New Char() {"|"c})
        For Each prm In prms
            i = prm.IndexOf("=")
            If i > 0 Then
                If prm.Substring(0, i).ToLower = prmName Then
                    ret = prm.Substring(i + 1)
                    ret = ret.Replace("\~", "|")
                    Exit For
                End If
            Else
                If prm.ToLower = prmName Then : ret = "True" : End If
            End If
        Next
        Return ret
    End Function

    Private Sub z_SetParamsValue(ByRef paramsText As String, ByVal prmName As String, ByVal value As String)
        Dim blnFind As Boolean
        Dim prm As String
        Dim prms() As String
        Dim i As Integer
        ' "True" is stored as the bare key in the caller's spelling, and an empty value or "False"
        ' becomes Nothing, meaning removal. Anything else becomes key=value with pipes escaped.
        ' For example, setting Size to "a|b" gives "Size=a\~b".
        Select Case value
            Case "True" : value = prmName
            Case String.Empty, "False" : value = Nothing
            Case Else
                'パラメーター指定文字をエスケープ
                value = value.Replace("|", "\~")
                value = prmName & "=" & value
        End Select
        prmName = prmName.ToLower
        ' The text is rebuilt entry by entry. Every entry whose key matches, ignoring case, is
        ' replaced by the new form, or dropped when the new form is Nothing.
        prms = paramsText.Split(New Char() {"|"c})
        paramsText = String.Empty
        For Each prm In prms
            i = prm.IndexOf("=")
            If i > 0 Then
                If prm.Substring(0, i).ToLower = prmName Then
                    'パラメーターがあるばあい
                    blnFind = True
                    prm = value
                End If
            Else
                If prm.ToLower = prmName Then
                    'パラメーターがあるばあい
                    blnFind = True
                    prm = value
                End If
            End If
            If prm Is Nothing = False Then
                If paramsText = String.Empty Then
                    paramsText = prm
                Else
                    paramsText &= "|" & prm
                End If
            End If
        Next
        ' An entry is appended only when no existing entry matched and the call is not a removal.
        ' For example, setting x to "1" on "a|b" gives "a|b|x=1".
        If blnFind = False And value Is Nothing = False Then
            'パラメーターがなかった場合追加
            If paramsText = String.Empty Then
                paramsText = value
            Else
                paramsText &= "|" & value
            End If
        End If
    End Sub
End Class
End Namespace
