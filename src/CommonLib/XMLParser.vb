' Wraps a single XmlDocument, held in m_XmlDoc, and exposes reads and edits on it addressed by
' XPath. A caller first fills the document with LoadFile or LoadXML, then uses the getters,
' setters and add and remove methods, and finally writes the result out with SaveFile. The
' getters, setters and add and remove methods find their target with SelectSingleNode or
' SelectNodes on that same document. Most methods catch every exception and report failure only
' through their return value: False, Nothing or 0. LoadXML, CopyToClipboard and the constructor
' have no handler, so their exceptions reach the caller. Before any load the document is empty, so
' every XPath lookup finds nothing and each lookup method reports failure.
Imports System.Xml

Namespace CommonLib
Public Class XMLParser
    ''' <summary>
    ''' This field is public, so callers can read or change the document directly. Every method of
    ''' the class works on this one instance, and each successful load replaces its content.
    ''' </summary>
    Public m_XmlDoc As New XmlDocument
    Private m_strLastError As String

    Public Sub New()
        ' Clearing the resolver stops Load and LoadXml from fetching external DTDs or entities
        ' that a document refers to. The setting stays on m_XmlDoc for every later load.
        m_XmlDoc.XmlResolver = Nothing
    End Sub

#Region "Public Method"

    '************************************************************************************
    '* Name         : LoadFile
    '* Function     : 加载一个XML文件
    '* Parameters   : strFilePath       IN      XML文件路径
    '* Returns      :   TRUE        成功
    '*                  FALSE       失败
    '* Date         : 2009.05.08
    '************************************************************************************
    Public Function LoadFile(ByVal strFilePath As String) As Boolean
        Try
            ' A missing file returns False before Load runs, so the previously loaded content
            ' stays in place.
            If (System.IO.File.Exists(strFilePath) = False) Then
                Return False
            End If
            ' Parse and I/O errors are caught below and also give False, so the caller cannot tell
            ' a missing file from malformed XML.
            m_XmlDoc.Load(strFilePath)
            Return True
        Catch ex As System.Exception
            Return False
        End Try
    End Function

    '************************************************************************************
    '* Name         : SetAttribContent
    '* Function     : 设置一个节点的属性值
    '* Parameters   : strXPath          IN      节点XPath路径
    '*                strAttribName     IN      属性名称
    '*                strData           IN      属性值
    '* Returns      :   TRUE        成功
    '*                  FALSE       失败
    '* Date         : 2009.05.08
    '************************************************************************************
    Public Function SetAttribContent(ByVal strXPath As String, ByVal strAttribName As String, ByVal strData As String) As Boolean
        Dim XmlNode As XmlNode

        Try
            ' SelectSingleNode returns only the first match. With no match it returns Nothing, the
            ' next line throws, and the method returns False.
            XmlNode = m_XmlDoc.SelectSingleNode(strXPath)
            ' Only an attribute that already exists is changed. If the node has no attribute of
            ' this name, Attributes() yields Nothing, the assignment throws, and False is returned
            ' without the attribute being created.
            XmlNode.Attributes(strAttribName).Value = strData
        Catch ex As System.Exception
            Return False
        End Try

        Return True
    End Function

    '************************************************************************************
    '* Name         : GetAttribContent
    '* Function     : 获取一个节点的属性值
    '* Parameters   : strXPath          IN      节点XPath路径
    '*                strAttribName     IN      属性名称
    '* Returns      : nothing       失败
    '*                strDate         属性值
    '* Date         : 2009.05.08
    '************************************************************************************
    Public Function GetAttribContent(ByVal strXPath As String, ByVal strAttribName As String) As String
        Dim XmlNode As XmlNode

        Try
            ' Only the first match is read: for <r><a k="1"/><a k="2"/></r>, the path /r/a with
            ' name k returns "1".
            XmlNode = m_XmlDoc.SelectSingleNode(strXPath)
            Return XmlNode.Attributes(strAttribName).Value
        Catch ex As System.Exception
            ' Nothing covers both a missing node and a missing attribute, so callers must test for
            ' Nothing before using the result.
            Return Nothing
        End Try

    End Function

    '************************************************************************************
    '* Name         : GetAttribContent
    '* Function     : 获取符合条件的节点的属性值
    '* Parameters   : strXPath          IN      节点XPath路径
    '*                strAttribName     IN      属性名称
    '*                lstStrDatat       IN      属性值
    '* Returns      :   TRUE        成功
    '*                  FALSE       失败
    '* Date         : 2009.05.08
    '************************************************************************************
    Public Function GetAttribContent(ByVal strXPath As String, ByVal strAttribName As String, ByRef lstStrDatat As List(Of String)) As Boolean
        Dim XmlNode As XmlNode

        Try
            ' Reads the attribute from every direct child of the first matching node, in document
            ' order: for <r><a k="1"/><a k="2"/></r>, path /r and name k add "1" then "2".
            XmlNode = m_XmlDoc.SelectSingleNode(strXPath)
            For Each xmlchildNode As XmlNode In XmlNode.ChildNodes
                ' Values are appended to whatever the caller's list already holds, and the list
                ' must already exist. A child without the attribute, or a text or comment child
                ' whose Attributes is Nothing, throws. The method then returns False, and the
                ' values read so far stay in the list.
                lstStrDatat.Add(xmlchildNode.Attributes(strAttribName).Value)
            Next
            Return True
        Catch ex As System.Exception
            Return False
        End Try
    End Function

    '************************************************************************************
    '* Name         : AddChildEle
    '* Function     : 加入一个新的节点
    '* Parameters   : strXPath      IN      新节点要加入的父节点的路径
    '*                strEleName    IN      新节点所包含的元素
    '*                strContent    IN      新节点所包含的内容
    '* Returns      :   TRUE        成功
    '*                  FALSE       失败
    '* Date         : 2009.05.08
    '************************************************************************************
    Public Function AddChildEle(ByVal strXPath As String, ByVal strEleName As String, ByVal strContent As String) As Boolean
        Dim xmlNode As XmlNode
        Dim xmlElement As XmlElement

        Try
            xmlNode = m_XmlDoc.SelectSingleNode(strXPath)
            ' CreateElement only makes a node owned by m_XmlDoc. It joins the tree at AppendChild,
            ' as the parent's last child.
            xmlElement = m_XmlDoc.CreateElement(strEleName)
            xmlElement.InnerText = strContent
            ' A parent path that matches nothing makes this throw, so the method returns False and
            ' the document is unchanged.
            xmlNode.AppendChild(xmlElement)
        Catch ex As System.Exception
            Return False
        End Try
        Return True
    End Function
    '************************************************************************************
    '* Name         : AddChildEle
    '* Function     : 加入一个新的节点和他的属性(多个)
    '* Parameters   : strXPath      IN      新节点要加入的父节点的路径
    '*                strEleName    IN      新节点所包含的元素
    '*                strContent    IN      新节点所包含的内容
    '*                oArray        In  Struct_XMLAttrib结构的array
    '* Returns      :   TRUE        成功
    '*                  FALSE       失败
    '* Date         : 2009.05.08
    '************************************************************************************
    Public Function AddChildEle(ByVal strXPath As String, ByVal strEleName As String, ByVal strContent As String, _
                                ByVal oArray As ArrayList) As Boolean
        Dim xmlNode As XmlNode
        Dim xmlElement As XmlElement
        Dim I As Short
        Dim atb_collect As XmlAttributeCollection
        Dim atb As XmlAttribute
        Dim oStruct As GlobalType.Struct_XMLAttrib

        Try
            xmlNode = m_XmlDoc.SelectSingleNode(strXPath)
            xmlElement = m_XmlDoc.CreateElement(strEleName)
            xmlElement.InnerText = strContent

            ' Nothing or an empty list adds the element without attributes, the same as the
            ' three-argument overload.
            If (oArray IsNot Nothing) AndAlso (oArray.Count > 0) Then
                atb_collect = xmlElement.Attributes
                For I = 0 To oArray.Count - 1
                    ' Every item must be a GlobalType.Struct_XMLAttrib. Any other item makes
                    ' DirectCast throw, and the method returns False.
                    oStruct = DirectCast(oArray(I), GlobalType.Struct_XMLAttrib)
                    atb = m_XmlDoc.CreateAttribute(oStruct.strName)
                    atb.Value = DirectCast(oArray(I), GlobalType.Struct_XMLAttrib).strValue
                    ' Append replaces an attribute of the same name, so duplicate names keep the
                    ' last value: items (id, 1) then (id, 2) give id="2".
                    atb_collect.Append(atb)
                Next
            End If

            ' Attributes are built on the detached element before this append, so a failure while
            ' building them leaves the document unchanged.
            xmlNode.AppendChild(xmlElement)
        Catch ex As System.Exception
            Return False
        End Try
        Return True
    End Function

    '************************************************************************************
    '* Name         : AddChildEle
    '* Function     : 加入一个新的节点和他的属性(多个)
    '* Parameters   : strXPath      IN      新节点要加入的父节点的路径
    '*                strEleName    IN      新节点所包含的元素
    '*                strContent    IN      新节点所包含的内容
    '*                oArray        In  Struct_XMLAttrib结构的array
    '*                nIndex        IN      新节点要加入的父节点索引
    '* Returns      :   TRUE        成功
    '*                  FALSE       失败
    '* Date         : 2009.05.08
    '************************************************************************************
    Public Function AddChildEle(ByVal strXPath As String, ByVal strEleName As String, ByVal strContent As String, _
                                ByVal oArray As ArrayList, ByVal nIndex As Integer) As Boolean
        Dim oXmlNodeList As XmlNodeList
        Dim xmlElement As XmlElement
        Dim I As Short
        Dim atb_collect As XmlAttributeCollection
        Dim atb As XmlAttribute
        Dim oStruct As GlobalType.Struct_XMLAttrib

        Try
            ' Collects every match, not just the first, so nIndex can pick one of several parents
            ' that share the same path.
            oXmlNodeList = m_XmlDoc.SelectNodes(strXPath)
            xmlElement = m_XmlDoc.CreateElement(strEleName)
            xmlElement.InnerText = strContent

            If (oArray IsNot Nothing) AndAlso (oArray.Count > 0) Then
                atb_collect = xmlElement.Attributes
                For I = 0 To oArray.Count - 1
                    oStruct = DirectCast(oArray(I), GlobalType.Struct_XMLAttrib)
                    atb = m_XmlDoc.CreateAttribute(oStruct.strName)
                    atb.Value = DirectCast(oArray(I), GlobalType.Struct_XMLAttrib).strValue
                    atb_collect.Append(atb)
                Next
            End If
            ' nIndex is zero-based: if /root/row matches three rows, 1 appends to the second.
            ' Item() returns Nothing for an index outside the list, so a negative or too large
            ' nIndex makes this throw and the method return False.
            oXmlNodeList.Item(nIndex).AppendChild(xmlElement)
        Catch ex As System.Exception
            Return False
        End Try
        Return True
    End Function


    '************************************************************************************
    '* Name         : RemoveChildEle
    '* Function     : 删除一个子节点
    '* Parameters   : strXPath      IN      子节点的路径
    '*                strEleName    IN      移除节点所包含的元素
    '* Returns      :   TRUE        成功
    '*                  FALSE       失败
    '* Date         : 2009.05.08
    '************************************************************************************
    Public Function RemoveChildEle(ByVal strXPath As String, ByVal strEleName As String) As Boolean
        Dim xmlNode As XmlNode

        Try
            ' Only the first node matching the path is used as the parent.
            xmlNode = m_XmlDoc.SelectSingleNode(strXPath)
            ' Item(name) picks the first child element with that name, so one call removes at most
            ' one child. With no such child the removal throws and the method returns False.
            xmlNode.RemoveChild(xmlNode.Item(strEleName))
        Catch ex As System.Exception
            Return False
        End Try

        Return True
    End Function


    '************************************************************************************
    '* Name         : RemoveAllChildEle
    '* Function     : 删除全部子节点
    '* Parameters   : strXPath      IN      子节点的路径
    '* Returns      :   TRUE        成功
    '*                  FALSE       失败
    '* Date         : 2009.05.08
    '************************************************************************************
    Public Function RemoveAllChildEle(ByVal strXPath As String) As Boolean
        Dim xmlNode As XmlNode

        Try
            xmlNode = m_XmlDoc.SelectSingleNode(strXPath)
            ' Walks from the last index down because each removal shifts the later children left;
            ' counting upward would skip nodes. Element, text and comment children are all
            ' removed, while the node's own attributes stay.
            For i As Integer = xmlNode.ChildNodes.Count - 1 To 0 Step -1
                xmlNode.RemoveChild(xmlNode.ChildNodes.Item(i))
            Next
        Catch ex As System.Exception
            Return False
        End Try

        Return True
    End Function


    '************************************************************************************
    '* Name         : RemoveAttrib
    '* Function     : 移除一个节点的属性
    '* Parameters   : strXPath          IN      父节点的路径
    '*                strAttribName     IN      属性名称
    '* Returns      :   TRUE        成功
    '*                  FALSE       失败
    '* Date         : 2009.05.08
    '************************************************************************************
    Public Function RemoveAttrib(ByVal strXPath As String, ByVal strAttribName As String) As Boolean
        Dim xmlnode As XmlNode
        Dim xmlAttrVec As XmlAttributeCollection

        Try
            ' A path matching no node, or a matched node that is not an element, leaves Attributes
            ' as Nothing, so the next lines throw and the method returns False.
            xmlnode = m_XmlDoc.SelectSingleNode(strXPath)
            xmlAttrVec = xmlnode.Attributes
            xmlAttrVec.Remove(xmlAttrVec.ItemOf(strAttribName))
        Catch ex As System.Exception
            Return False
        End Try

        Return True
    End Function

    '************************************************************************************
    '* Name         : RemoveAllAttrib
    '* Function     : 移除一个节点的所有属性
    '* Parameters   : strXPath          IN      父节点的路径
    '* Returns      :   TRUE        成功
    '*                  FALSE       失败
    '* Date         : 2009.05.08
    '************************************************************************************
    Public Function RemoveAllAttrib(ByVal strXPath As String) As Boolean
        Dim xmlNode As XmlNode
        Dim xmlAttrVec As XmlAttributeCollection

        Try
            ' Only the first matching node loses its attributes; its children and their attributes
            ' are untouched.
            xmlNode = m_XmlDoc.SelectSingleNode(strXPath)
            xmlAttrVec = xmlNode.Attributes
            xmlAttrVec.RemoveAll()
        Catch ex As System.Exception
            Return False
        End Try

        Return True
    End Function


    '************************************************************************************
    '* Name         : GetElementContent
    '* Function     : 获取元素值
    '* Parameters   : strXPath          IN      节点XPath路径
    '* Returns      :   nothing     失败
    '*                  strDate     返回element值
    '* Date         : 2009.05.08
    '************************************************************************************
    Public Function GetElementContent(ByVal strXPath As String) As String
        Dim xmlNode As XmlNode
        Dim strElementContent As String

        Try
            xmlNode = m_XmlDoc.SelectSingleNode(strXPath)
            ' InnerText joins all descendant text, so <a>x<b>y</b></a> returns "xy". Nothing means
            ' the path matched no node.
            strElementContent = xmlNode.InnerText.ToString()
        Catch ex As System.Exception
            Return Nothing
        End Try

        Return strElementContent
    End Function


    '************************************************************************************
    '* Name         : SetElementContent
    '* Function     : 设置节点内容
    '* Parameters   : strXPath          IN      节点路径
    '*                strData           IN      要写入的内容
    '* Returns      :   TRUE        成功
    '*                  FALSE       失败
    '* Date         : 2009.05.08
    '************************************************************************************
    Public Function SetElementContent(ByVal strXPath As String, ByVal strData As String) As Boolean
        Dim xmlparentNode As XmlNode
        Dim xmlText As XmlText

        Try
            xmlparentNode = m_XmlDoc.SelectSingleNode(strXPath)
            ' Three cases follow. An empty node gets the text through InnerText, so <a/> becomes
            ' <a>v</a>. A node with a direct text or CDATA child has that child's value replaced.
            ' Any other node gets a new text node in front of its children.
            If 0 = xmlparentNode.ChildNodes.Count Then ' 用InnerText
                xmlparentNode.InnerText = strData
            Else
                Dim xmlOldText As XmlNode = Nothing
                For Each xmlChild As XmlNode In xmlparentNode.ChildNodes
                    ' CDATA counts as text here, so a CDATA child keeps its CDATA form and only
                    ' its value changes.
                    If XmlNodeType.Text = xmlChild.NodeType OrElse XmlNodeType.CDATA = xmlChild.NodeType Then
                        xmlOldText = xmlChild
                        Exit For
                    End If
                Next
                If xmlOldText IsNot Nothing Then ' 本身是Text节点
                    ' Only the first text or CDATA node is replaced, and later text nodes in mixed content
                    ' keep their old text.
                    xmlOldText.Value = strData
                Else                                                            ' 创建一个Text节点
                    xmlText = m_XmlDoc.CreateTextNode(strData)
                    ' Keeps existing child elements and puts the text before them, e.g.
                    ' <a><b/></a> becomes <a>x<b/></a>. Only nodes without a direct text or CDATA
                    ' child take this branch.
                    xmlparentNode.PrependChild(xmlText)
                End If
            End If
        Catch ex As System.Exception
            Return False
        End Try

        Return True
    End Function

    '************************************************************************************
    '* Name         : SetElementContent
    '* Function     : 设置节点内容
    '* Parameters   : strXPath          IN      节点路径
    '*                strData           IN      要写入的内容
    '*                nIndex            IN      节点索引
    '* Returns      :   TRUE        成功
    '*                  FALSE       失败
    '* Date         : 2009.05.08
    '************************************************************************************
    Public Function SetElementContent(ByVal strXPath As String, ByVal strData As String, ByVal nIndex As Integer) As Boolean
        Dim oXmlNodeList As XmlNodeList
        Dim xmlparentNode As XmlNode
        Dim xmlText As XmlText

        Try
            ' Works like the single-node overload but acts on the zero-based nIndex-th match. An
            ' index outside the list makes Item return Nothing, and the method returns False.
            oXmlNodeList = m_XmlDoc.SelectNodes(strXPath)
            xmlparentNode = oXmlNodeList.Item(nIndex)
            If 0 = xmlparentNode.ChildNodes.Count Then ' 用InnerText
                xmlparentNode.InnerText = strData
            Else
                ' Unlike the other overload, only the first child is tested and CDATA does not
                ' count. For <a><b/>old</a> the text is prepended, giving <a>new<b/>old</a>, and
                ' the old text stays.
                If XmlNodeType.Text = xmlparentNode.ChildNodes(0).NodeType Then ' 本身是Text节点
                    xmlparentNode.ChildNodes(0).Value = strData
                Else                                                            ' 创建一个Text节点
                    xmlText = m_XmlDoc.CreateTextNode(strData)
                    xmlparentNode.PrependChild(xmlText)
                End If
            End If
        Catch ex As System.Exception
            Return False
        End Try

        Return True
    End Function

    '************************************************************************************
    '* Name         : ClearElementContent
    '* Function     : 根据路径清空对应节点的元素值
    '* Parameters   : strListXPath      IN      节点路径列表
    '* Returns      :   TRUE        成功
    '*                  FALSE       失败
    '* Date         : 2009.05.08
    '************************************************************************************
    Public Function ClearElementContent(ByVal strListXPath As List(Of String)) As Boolean

        Dim xmlNode As XmlNode
        Try
            ' Paths are handled in list order. An unmatched path passes Nothing to
            ' ClearNodeElementContent, which throws, so the method returns False with earlier
            ' paths already cleared and later ones skipped. An empty list clears nothing and
            ' returns True.
            For Each str As String In strListXPath
                xmlNode = m_XmlDoc.SelectSingleNode(str)            '这种方法有一定的问题,当节点名称相同时取第一节点
                ClearNodeElementContent(xmlNode)
            Next

        Catch ex As Exception
            Return False
        End Try

        Return True

    End Function

    '************************************************************************************
    '* Name         : ClearNodeElementContent
    '* Function     : 清空节点的元素值
    '* Parameters   : oNode       IN      父节点
    '* Date         : 2009.05.08
    '************************************************************************************
    Private Sub ClearNodeElementContent(ByVal oNode As XmlNode)
        ' Recurses down to the leaves and blanks each one. Text and CDATA nodes lose their
        ' characters, while elements and attributes are kept. For <a x="1"><b>t</b></a>, the t is
        ' removed but <a x="1"> and <b> remain.
        If 0 = oNode.ChildNodes.Count Then
            oNode.InnerText = String.Empty
            Return
        Else
            ' Setting a leaf's text neither adds nor removes children, so clearing during this
            ' loop does not disturb the iteration.
            For Each xmln As XmlNode In oNode.ChildNodes
                ClearNodeElementContent(xmln)
            Next
        End If
    End Sub


    '************************************************************************************
    '* Name         : LoadXML
    '* Function     : 加载XML内容
    '* Parameters   : strXML       IN      XML的内容
    '* 加此函数目的：UI层只使用XMLParser
    '************************************************************************************
    Public Sub LoadXML(ByVal strXML As String)
        ' Replaces the whole document with the parsed string. Unlike LoadFile there is no Try, so
        ' malformed XML raises an XmlException to the caller.
        m_XmlDoc.LoadXml(strXML)
    End Sub

    '************************************************************************************
    '* Name         : CopyToClipboard
    '* Function     : 把XML内容拷贝到剪贴板
    '************************************************************************************
    Public Sub CopyToClipboard()
        ' Copies the full serialized document, including any XML declaration. Clipboard.SetText
        ' needs an STA thread, and any exception reaches the caller.
        System.Windows.Forms.Clipboard.SetText(m_XmlDoc.OuterXml)
    End Sub

    '************************************************************************************
    '* Name         : GetNodeCount
    '* Function     : 获取父节点下的子节点个数
    '* Parameters   : strXPath     IN      父节点的XPath
    '* Returns      :   0           失败
    '*                  int         父节点下的子节点个数
    '************************************************************************************
    Public Function GetNodeCount(ByVal strXPath As String) As Integer
        Dim xmlNode As XmlNode
        Dim intCount As Integer

        Try
            xmlNode = m_XmlDoc.SelectSingleNode(strXPath)
            ' Counts every direct child node of the first match, text and comments included, so
            ' <r>x<a/></r> gives 2. A failure also returns 0, which a caller cannot tell apart
            ' from a node with no children.
            intCount = xmlNode.ChildNodes.Count
        Catch ex As System.Exception
            Return 0
        End Try

        Return intCount
    End Function

    '************************************************************************************
    '* Name         : GetNodeCount
    '* Function     : 获取父节点下符合条件的子节点个数
    '* Parameters   : strXPath     IN      父节点的XPath
    '*                strEleName   IN      子节点包含的元素
    '* Returns      :   0           失败
    '*                  int         父节点下的符合条件的子节点个数
    '* Date         : 2009.05.08
    '************************************************************************************
    Public Function GetNodeCount(ByVal strXPath As String, ByVal strEleName As String) As Integer
        Dim xmlNode As XmlNode
        Dim intCount As Integer
        Dim i As Short

        Try
            xmlNode = m_XmlDoc.SelectSingleNode(strXPath)
            intCount = 0
            ' Counts only direct element children whose Name matches exactly, case and prefix
            ' included: for <r><a/>t<a/><b/></r>, path /r and name a give 2.
            For i = 0 To xmlNode.ChildNodes.Count - 1 Step 1
                If (xmlNode.ChildNodes(i).Name = strEleName) _
                      AndAlso (xmlNode.ChildNodes(i).NodeType = XmlNodeType.Element) Then
                    intCount += 1
                End If
            Next
        Catch ex As System.Exception
            Return 0
        End Try

        Return intCount
    End Function

    '************************************************************************************
    '* Name         : SaveFile
    '* Function     : 保存一个XML文件
    '* Parameters   : strFilePath       IN      XML文件路径
    '* Returns      :   TRUE        成功
    '*                  FALSE       失败
    '* Date         : 2009.05.08
    '************************************************************************************
    Public Function SaveFile(ByVal strFilePath As String) As Boolean
        Try
            ' Writes m_XmlDoc as it currently is in memory, replacing any existing file at the
            ' path. Write errors give False.
            m_XmlDoc.Save(strFilePath)
        Catch ex As System.Exception
            Return False
        End Try
        Return True
    End Function

#End Region
End Class
End Namespace
