Imports System.IO
Imports System.Xml

Namespace Item
Public Class ParamFile
    Private _Name As String
    Private _Extend As String
    Private _ParamsFile As String
    Private _FileExist As Boolean = False
    Friend Property ParamsFile() As String
        Get
            Return _ParamsFile
        End Get
        Set(ByVal Value As String)
            _ParamsFile = Value
        End Set
    End Property
    Public ReadOnly Property FileExist() As Boolean
        Get
            Return _FileExist
        End Get
    End Property
    Public Sections As New ArrayList()

    '=================================================================================================
    Public Sub New()
        _Name = String.Empty
        _Extend = String.Empty
        _ParamsFile = String.Empty
    End Sub
    Public Sub New(ByVal prmsFile As String)
        _ParamsFile = prmsFile
        Dim pText As String = prmsFile
        ' Only the part after the last backslash is split, so "C:\cfg\app.prm.bak" gives the name
        ' "app" and the extension "prm.bak", because the split happens at the first dot.
        Dim ipos As Int32 = pText.LastIndexOf("\")
        If ipos >= 0 Then pText = pText.Substring(ipos + 1)

        ipos = pText.IndexOf(".")
        If ipos >= 0 Then
            _Name = pText.Substring(0, ipos)
            _Extend = pText.Substring(ipos + 1)
        Else
            _Name = pText
            _Extend = String.Empty
        End If
        ' The plain-text pass runs first. The XML pass runs only when that pass stops at a line
        ' that begins with "<?xml". Sections read before that line are kept, and the XML sections
        ' are merged into them through AddSection.
        If IO.File.Exists(_ParamsFile) Then
            _FileExist = True
            If Me.z_ReadPrmFile(prmsFile) Then
                Me.z_ReadXmlFile(prmsFile)
            End If
        End If
    End Sub

    '=================================================================================================
    Private Function z_ReadPrmFile(ByVal prmsFile As String) As Boolean
        Dim res As Boolean = False
        Dim section As ParamSection = Nothing
        Dim item As ParamItem = Nothing
        Dim sItem As String = String.Empty

        Dim sr As New StreamReader(prmsFile, System.Text.Encoding.Default)
        Dim line As String
        Dim ypos, xpos As Int32
        Do While sr.Peek() > -1
            ' Trailing blanks are removed so that a header like "[main]   " still ends in "]" and
            ' is recognised as a section.
            line = sr.ReadLine.TrimEnd

            ypos = line.IndexOf("<?xml")
            If ypos = 0 Then
                ' The file is xml type -> Reading complete, stop
                res = True
                Exit Do
            End If

            ypos = line.IndexOf("'")
            If ypos = 0 Then
                ' The comment line -> pass
                ' Пропускаем строку комментариев
            ElseIf line.Length >= 2 _
            AndAlso line(0) = "[" _
            AndAlso line(line.Length - 1) = "]" Then
                ' This is a section name define in the format '[section]'
                ' This string show that a new section of parameter string is detected
                line = line.Substring(1, line.Length - 2)
                ' AddSection merges into an existing section of the same name, so a header that
                ' appears twice continues the earlier section and replaces its params.
                section = Me.AddSection(line)
                ' The section's "item" parameter is the marker that begins item lines in this
                ' section. When it is empty, item lines are recognised by containing "#" instead.
                sItem = section.GetParam("item")

            ElseIf sItem = String.Empty Then
                If line = String.Empty Then
                    ' The empty line -> pass

                ElseIf line(0) = " " OrElse line.IndexOf("#") < 0 Then
                    '  The line is the text of the previous item
                    If Not item Is Nothing Then
                        ' Text is kept only after some item exists, so text lines before the first
                        ' item of the file are dropped. A section flagged "trim" strips both ends
                        ' of each text line.
                        If section.IsTrue("trim") Then line = line.Trim()
                        If item.Texts = String.Empty Then
                            item.Texts = line
                        Else
                            ' Several text lines are joined with a line feed, and Save writes them
                            ' back the same way.
                            item.Texts &= vbLf & line
                        End If
                    End If

                Else
                    ' The initialize line of the new parameter item
                    item = New ParamItem(line)
                    ' Items that appear before any header go into a nameless section, which Save
                    ' writes back without a header line.
                    If section Is Nothing Then section = Me.AddSection(String.Empty)
                    section.AddItem(item)
                End If
            Else
                'Если есть item текста
                xpos = line.IndexOf(sItem)
                ' With the marker ">>", the line ">>open#key=F2" becomes item "open" with params
                ' "key=F2". Any other line, even an empty one, is added to the current item's
                ' text.
                If xpos = 0 Then
                    ' The initialize line of the new parameter item
                    item = New ParamItem(line.Substring(sItem.Length))
                    If section Is Nothing Then section = Me.AddSection(String.Empty)
                    section.AddItem(item)
                Else
                    ' The item text 
                    If Not item Is Nothing Then
                        If section.IsTrue("trim") Then line = line.Trim()
                        If item.Texts = String.Empty Then
                            item.Texts = line
                        Else
                            item.Texts &= vbLf & line
                        End If
                    End If
                End If
            End If
        Loop
        sr.Close()
        Return res
    End Function

    ''' <summary>
    ''' Reads "Section" elements and "Item" elements, using their "Name" and "Params" attributes.
    ''' Each item is attached to the most recent section. Element content is not read, so items
    ''' loaded from XML have empty Texts.
    ''' </summary>
    Private Sub z_ReadXmlFile(ByVal xmlFile As String)
        Dim section As ParamSection = Nothing
        Dim item As ParamItem = Nothing
        Dim xtr As XmlTextReader = New XmlTextReader(xmlFile)
        ' Setting no resolver stops the reader from fetching external DTDs or entities named in
        ' the file.
        xtr.XmlResolver = Nothing
        xtr.WhitespaceHandling = WhitespaceHandling.None

        Try
            Do While xtr.Read()
                Dim sname, sprms, iname, iprms As String
                Select Case xtr.NodeType
                    Case XmlNodeType.Element
                        Select Case xtr.Name
                            Case "Document"
                                'skip

                            Case "Section"
                                sname = xtr.GetAttribute("Name")
                                sprms = xtr.GetAttribute("Params")

                                section = Me.AddSection(sname)
                                If sprms IsNot Nothing Then section.Params = sprms

                            Case "Item"
                                iname = xtr.GetAttribute("Name")
                                iprms = xtr.GetAttribute("Params")
                                If iprms Is Nothing Then iprms = String.Empty

                                item = New ParamItem(iname, iprms)
                                If section Is Nothing Then section = Me.AddSection(String.Empty)
                                section.AddItem(item)
                        End Select
                End Select
            Loop
        Finally
            xtr.Close()
        End Try
    End Sub

    '=================================================================================================
    Public Overridable Sub Save()
        ' OpenMode.Output replaces the whole file, so everything in Sections is written again in
        ' the line-based format, never as XML.
        Dim fn As Int32 = FreeFile()
        FileOpen(fn, _ParamsFile, OpenMode.Output)
        Dim sect As ParamSection
        Dim prit As ParamItem
        For Each sect In Me.Sections
            ' The text of the line of the section
            ' Текст строки секции(раздела)
            If Not (sect.Name = String.Empty And (sect.Params = String.Empty Or sect.Params Is Nothing)) Then
                If sect.Params Is Nothing OrElse sect.Params = String.Empty Then
                    PrintLine(fn, "[" & sect.Name & "]")
                Else
                    ' ToString produces "name#params", so the header keeps the section's params,
                    ' including its "item" marker and "trim" flag.
                    PrintLine(fn, "[" & sect.ToString() & "]")
                End If
            End If
            ' The text lines of all parameters of the section. 
            ' Output to the file the lines of all the parameters of the section
            ' Текстовые строки параметров секции. Выводим в файл строки всех параметров секции
            Dim sItem As String = sect.GetParam("item")
            For Each prit In sect.Items
                ' Each item line is prefixed with the section's item marker so the reader
                ' recognises it again. Without a marker, the "#" written by ToString serves the
                ' same purpose.
                PrintLine(fn, sItem & prit.ToString())
                If prit.Texts <> String.Empty Then PrintLine(fn, prit.Texts)
            Next
        Next
        FileClose(fn)
        _FileExist = True
    End Sub

    ''' <summary>
    ''' Looks in the first section only, for the item whose name equals that section's name, and
    ''' returns one of that item's parameters. It returns an empty string when there are no sections
    ''' or no such item.
    ''' </summary>
    Public Overridable Function GetParam(ByVal prmName As String) As String
        Dim res As String = String.Empty
        If Me.Sections.Count > 0 Then
            Dim sect As ParamSection = Me.Sections(0)
            Dim item As ParamItem = sect.GetItem(sect.Name)
            If Not item Is Nothing Then
                res = item.GetParam(prmName)
            End If
        End If
        Return res
    End Function

    '=================================================================================================
    Public Sub AddItem(ByVal sectionName As String, ByVal prmItem As ParamItem)
        'Получаем или создаем требуемый раздел
        Dim sect As ParamSection = Me.AddSection(sectionName)
        sect.AddItem(prmItem)
    End Sub

    ''' <summary>
    ''' Unlike AddItem, this replaces an item of the same name in place instead of adding a
    ''' duplicate.
    ''' </summary>
    Public Sub UpdateItem(ByVal sectionName As String, ByVal prmItem As ParamItem)
        Dim sect As ParamSection = Me.GetSection(sectionName)
        If sect Is Nothing Then sect = Me.AddSection(sectionName)
        sect.UpdateItem(prmItem)
    End Sub

    Public Function GetItem(ByVal sectionName As String, ByVal itemName As String) As ParamItem
        Dim sect As ParamSection = Me.GetSection(sectionName)
        If sect Is Nothing Then Return Nothing
        Return sect.GetItem(itemName)
    End Function

    ''' <summary>
    ''' The text is parsed like a header body, so "menu#item=&gt;&gt;" gives the name "menu". If a
    ''' section with that name already exists, its params are overwritten, even with an empty
    ''' string, and that existing object is returned.
    ''' </summary>
    Public Function AddSection(ByVal sectionText As String) As ParamSection
        Dim sctn As ParamSection = New ParamSection(sectionText)
        Dim sect As ParamSection = Me.GetSection(sctn.Name)
        If sect Is Nothing Then
            Me.Sections.Add(sctn)
            Return sctn
        Else
            'this section already exist
            sect.Params = sctn.Params
            Return sect
        End If
    End Function

    ''' <summary>
    ''' Appends without checking the name, so a duplicate name is possible. GetSection then finds
    ''' only the first section with that name.
    ''' </summary>
    Public Function AddSection(ByVal sectionData As ParamSection) As ParamSection
        Me.Sections.Add(sectionData)
        Return sectionData
    End Function

    ''' <summary>
    ''' Names are compared exactly, including case. The first match wins, and Nothing is returned
    ''' when no section matches.
    ''' </summary>
    Public Function GetSection(ByVal sectionName As String) As ParamSection
        Dim res As ParamSection = Nothing
        For Each prmsSection As ParamSection In Me.Sections
            If prmsSection.Name = sectionName Then
                res = prmsSection
                Exit For
            End If
        Next
        Return res
    End Function
End Class

'#############################################################################################
Public Class ParamSection
    Inherits ParamItem
    Public Sub New(ByVal sectionText As String)
        MyBase.New(sectionText)
    End Sub

    Public Items As New ArrayList()

    Public Sub AddItem(ByVal prmItem As ParamItem)
        ' Setting Parent lets an item compute its Index within this section.
        prmItem.Parent = Me
        Me.Items.Add(prmItem)
    End Sub

    Public Sub UpdateItem(ByVal prmItem As ParamItem)
        Dim item As ParamItem = Me.GetItem(prmItem.Name)
        If item Is Nothing Then
            prmItem.Parent = Me
            Me.Items.Add(prmItem)
        Else
            ' The existing object is kept, along with its Parent and position, and only its params
            ' and text are copied from the argument.
            item.Params = prmItem.Params
            item.Texts = prmItem.Texts
        End If

    End Sub

    Public Function GetItem(ByVal itemName As String) As ParamItem
        Dim res As ParamItem = Nothing
        For Each itm As ParamItem In Me.Items
            If itm.Name = itemName Then
                res = itm
                Exit For
            End If
        Next
        Return res
    End Function
End Class

'#############################################################################################
Public Class ParamItem
    Public Name As String
    Public Params As String
    Public Texts As String = String.Empty
    Public Parent As ParamSection

    Public Sub New(ByVal itemText As String)
        ' Only the first "#" splits the name from the params, so "a#b#c" gives the name "a" and
        ' the params "b#c".
        Dim ypos = itemText.IndexOf("#")
        If ypos >= 0 Then
            Me.Name = itemText.Substring(0, ypos)
            Me.Params = itemText.Substring(ypos + 1)
        Else
            Me.Name = itemText
            Me.Params = String.Empty
        End If
    End Sub

    Public Sub New(ByVal name As String, ByVal params As String)
        Me.Name = name
        Me.Params = params
    End Sub

    ''' <summary>
    ''' The 1-based position of the first item in the parent with the same name. It is 0 when there
    ''' is no parent or no match.
    ''' </summary>
    Public ReadOnly Property Index() As Int32
        Get
            Dim idx As Int32 = 0
            If Not Me.Parent Is Nothing Then
                Dim cnt As Int32
                For Each prmItem As ParamItem In Me.Parent.Items
                    cnt += 1
                    If prmItem.Name = Me.Name Then
                        idx = cnt
                        Exit For
                    End If
                Next
            End If
            Return idx
        End Get
    End Property

    Public Function GetParam(ByVal prmName As String, ByVal defValue As String) As String
        Dim val As String = Me.GetParam(prmName)
        ' An empty result is replaced by the default, whether the parameter is missing or set to
        ' an empty value.
        If val = String.Empty Then val = defValue
        Return val
    End Function

    Public Function GetParam(ByVal prmName As String) As String
        ' The name "name" in any case means the Name field itself, not an entry in Params.
        If prmName.ToLower = "name" Then
            Return Me.Name
        Else
            Return Me.z_GetParamsValue(Me.Params, prmName)
        End If
    End Function

    Public Function IsTrue(ByVal prmName As String) As Boolean
        Dim vl As String = Me.z_GetParamsValue(Me.Params, prmName)
        ' A parameter counts as true only as a bare flag or as the exact value "True". Values like
        ' "true" or "1" count as false.
        If vl = "True" Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function SetParam(ByVal prmNameValue As String) As Boolean
        Dim ypos As Int32 = prmNameValue.IndexOf("=")
        Dim pname As String
        Dim pvalue As String
        If ypos > 0 Then
            pname = prmNameValue.Substring(0, ypos)
            pvalue = prmNameValue.Substring(ypos + 1)
        Else
            pname = prmNameValue
            pvalue = String.Empty
        End If
        Return Me.SetParam(pname, pvalue)
    End Function
    Public Function SetParam(ByVal prmName As String, ByVal value As String) As Boolean
        If prmName.ToLower = "name" Then
            Me.Name = value
        Else
            Me.z_SetParamsValue(Me.Params, prmName, value)
        End If
        Return True
    End Function

    Public Function GetTexts(ByVal prmName As String) As String
        Return Me.z_GetParamsValue(Me.Texts, prmName)
    End Function

    Public Function IsTrueTexts(ByVal prmName As String) As Boolean
        Dim vl As String = Me.z_GetParamsValue(Me.Texts, prmName)
        If vl = "True" Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function SetTexts(ByVal prmName As String, ByVal value As String) As Boolean
        Me.z_SetParamsValue(Me.Texts, prmName, value)
        Return True
    End Function

    Public Overrides Function ToString() As String
        Dim res = Me.Name & "#" & Me.Params
        Return res
    End Function
    ''' <summary>
    ''' Keys are matched without regard to case. With "port=80|debug", asking for "DEBUG" gives
    ''' "True" and asking for "port" gives "80". The first matching "name=value" entry ends the
    ''' search. A bare flag sets "True" but the scan continues, so a later "name=value" entry can
    ''' still replace that result.
    ''' </summary>
    Private Function z_GetParamsValue(ByVal paramsText As String, ByVal prmName As String) As String
        prmName = prmName.ToLower
        Dim res As String = String.Empty
        Dim prms() As String = paramsText.Split("|")
        For Each param As String In prms
            Dim lpos As Int32 = param.IndexOf("=")
            If lpos > 0 Then
                If param.Substring(0, lpos).ToLower <> prmName Then Continue For

                res = param.Substring(lpos + 1)
                ' The sequence "\~" stands for a "|" inside a value, since "|" separates the
                ' entries.
                res = res.Replace("\~", "|")
                Exit For

            ElseIf param.ToLower = prmName Then
                res = "True"
            End If
        Next
        Return res
    End Function
    ''' <summary>
    ''' Rewrites paramsText in place. The entry for prmName is replaced wherever it appears, or
    ''' appended at the end if none exists. "True" is stored as a bare flag, while an empty value,
    ''' "False" or Nothing removes the entry.
    ''' </summary>
    Private Sub z_SetParamsValue(ByRef paramsText As String, ByVal prmName As String, ByVal value As String)
        Dim valueOk As Boolean
        If Not value Is Nothing Then
            Select Case value
                Case "True"
                    value = prmName
                Case String.Empty, "False"
                    value = Nothing
                Case Else
                    ' For example, setting "port" to "a|b" on "port=80|debug" gives
                    ' "port=a\~b|debug".
                    value = value.Replace("|", "\~")
                    value = prmName & "=" & value
            End Select
        End If

        ' Matching is done in lower case, but the entry was already built from the caller's
        ' spelling, so that spelling is what gets stored.
        prmName = prmName.ToLower
        Dim prms() As String = paramsText.Split("|")
        paramsText = ""
        For Each param As String In prms
            Dim lpos As Int32 = param.IndexOf("=")
            If lpos > 0 Then
                If param.Substring(0, lpos).ToLower = prmName Then
                    valueOk = True
                    param = value
                End If
            ElseIf param.ToLower = prmName Then
                valueOk = True
                ' Every entry for this name is replaced by the new value, or dropped when the
                ' value is Nothing. For example, setting "debug" to "False" on "port=80|debug"
                ' leaves "port=80".
                param = value
            End If
            If Not param Is Nothing Then
                If paramsText = String.Empty Then
                    paramsText = param
                Else
                    paramsText &= "|" & param
                End If
            End If
        Next
        ' The value is appended only when no existing entry matched, so a removal never adds
        ' anything.
        If Not valueOk And Not value Is Nothing Then
            If paramsText = String.Empty Then
                paramsText = value
            Else
                paramsText &= "|" & value
            End If
        End If
    End Sub
End Class
End Namespace
