Option Explicit On
Option Strict On

Imports System.IO

Imports System.Xml

''' <summary>
''' Provides integration to xml file manipulation functions.
''' </summary>
Public Class XmlConfigFile
    Implements IConfigFile

#Region "private members"

    ' xml document
    Private m_Document As New XmlDocument
    ' file path
    Private m_FilePath As String
    ' file existense check result
    Private m_DoesExist As Boolean

#Region "internal functions"

#Region "GetAttribute"

    ''' <summary>
    ''' Gets attribute value of the node.
    ''' </summary>
    ''' <param name="node">Usually the section or the key node.</param>
    ''' <param name="attribute">Key or section attribute.</param>
    ''' <param name="default">Gives default value in case of fail.</param>
    ''' <returns>System.String value with result.</returns>
    ''' <remarks>
    ''' Attributes can be assigned to all sections, keys and imaginary keys
    ''' </remarks>
    Private Function getAttribute(ByVal node As XmlNode, _
                ByVal attribute As String, ByVal [default] As String) As String
        ' checks for file existense
        If m_DoesExist = False Then
            Return [default]
        End If

        ' checks for empty node
        If node Is Nothing Then
            Return [default]
        End If

        ' encode the attribute name, as writeAttribute does
        attribute = XmlConvert.TitleEncode(attribute)

        Dim attributeNode As XmlAttribute = node.Attributes(attribute)

        ' checks for existense of the attribute
        If attributeNode Is Nothing Then
            ' Only a missing attribute falls back to the default; an attribute that is present but
            ' empty returns empty text.
            Return [default]
        End If

        ' return attribute value
        Return attributeNode.InnerText

    End Function

#End Region ' end GetAttribute

#Region "GetChildrenNodeNames"

    ''' <summary>
    ''' Gets child nodes names as array list of the node.
    ''' </summary>
    ''' <param name="nodeName">Name of the node.</param>
    ''' <param name="unique">Make array list items unique.</param>
    ''' <returns>System.Collections.ArrayList object with the list of child node names.</returns>
    Private Function getChildrenNodeNames(ByVal nodeName As String, ByVal unique As Boolean) As ArrayList
        ' encode the node name
        nodeName = XmlConvert.TitleEncode(nodeName)

        ' checks for file existense
        If m_DoesExist = False Then
            ' Nothing marks an unloaded file. A missing node gives an empty list instead.
            Return Nothing
        End If

        ' variable that indicates current node
        Dim currentNode As XmlNode

        ' initialize the node name holder
        Dim nodeNames As New ArrayList

        ' try to find the specified node
        Try
            ' The literal name "root" stands for the document element itself. GetKeyNames("root")
            ' therefore returns the section names, not the keys of a section called root.
            If nodeName = "root" Then
                ' if root node is called
                currentNode = m_Document.DocumentElement
            Else
                ' Unlike findSection, this path is relative to the document element, so it works
                ' whatever the root is called. An expression that cannot be evaluated throws and
                ' is swallowed below, leaving currentNode Nothing.
                currentNode = m_Document.DocumentElement.SelectSingleNode(nodeName)

            End If
        Catch
            ' if node is not found
        End Try

        ' check for empty node
        If currentNode Is Nothing Then
            ' An absent node or a failed lookup gives an empty list, so callers cannot tell a
            ' missing section from an empty one.
            Return nodeNames
        End If

        ' check for empty child nodes list
        If currentNode.HasChildNodes = False Then
            Return nodeNames
        End If

        ' iterate through the childnodes and add values
        Dim nodes As XmlNodeList = currentNode.ChildNodes
        ' ChildNodes holds every child, not just elements; a comment is no key or section.
        For i As Integer = 0 To nodes.Count - 1
            If nodes.Item(i).NodeType <> XmlNodeType.Element Then Continue For

            ' should the names be unique or not
            If unique = True Then
                ' make sure we don't add dublicate names
                If nodeNames.IndexOf(nodes.Item(i).Name) = -1 Then
                    ' IndexOf scans the list each time, so a unique listing keeps the order of
                    ' first appearance.
                    nodeNames.Add(nodes.Item(i).Name)
                End If
            Else
                ' add values anyway
                nodeNames.Add(nodes.Item(i).Name)
            End If
        Next

        ' return result
        Return nodeNames
    End Function

#End Region ' end GetChildrenNodeNames

#Region "GetValue and internal GetKeyValue"

    ''' <summary>
    ''' Gets a string value from the key.
    ''' </summary>
    ''' <param name="section">Section of the key.</param>
    ''' <param name="key">Key to read.</param>
    ''' <param name="keyId">Gives key id if specified. If omitted actual key id will be used.</param>
    ''' <param name="default">Gives default value in case of fail.</param>
    ''' <returns>System.String object with the value.</returns>
    Private Function getKeyValue(ByVal section As String, ByVal key As String, _
                ByVal keyId As String, ByVal [default] As String) As String
        ' encode the section and key
        section = XmlConvert.TitleEncode(section)
        key = XmlConvert.TitleEncode(key)

        ' checks for file existense
        If m_DoesExist = False Then
            ' A file that failed to load always yields the default, the same as a missing section
            ' or key.
            Return [default]
        End If

        Dim node As XmlNode
        Dim sectionNode As XmlNode

        ' try to find the section
        sectionNode = findSection(section)

        ' return default if section is not found
        If sectionNode Is Nothing Then
            Return [default]
        End If

        ' try to find the key
        node = findKey(sectionNode, key, keyId)

        ' return default if key is not found
        If node Is Nothing Then
            ' Which key is read depends on keyId: "" takes the first key of this name, a number
            ' takes the key with that id attribute, and "-1" never matches, giving the default.
            Return [default]
        End If

        ' return found key value
        Return node.InnerText

    End Function

    ''' <summary>
    ''' Gets list of all config values from section. This function is for internal use only.
    ''' </summary>
    ''' <param name="section">Current section.</param>
    ''' <param name="key">Current key.</param>
    ''' <param name="onlyFirst">True to get only first value, False to get all values.</param>
    ''' <returns>Config list object with found values.</returns>
    Private Function getConfigValues(ByVal section As String, _
                ByVal key As String, ByVal onlyFirst As Boolean) As ConfigList
        ' encode the section and key
        section = XmlConvert.TitleEncode(section)
        key = XmlConvert.TitleEncode(key)

        ' checks for file existense
        If m_DoesExist = False Then
            ' Nothing here marks an unloaded file. Within a loaded file only the single-key path
            ' can return Nothing.
            Return Nothing
        End If

        ' check if all keys from the section need to be returned
        If key = "" Then

            ' get key names list
            Dim names As ArrayList = getChildrenNodeNames(section, True)

            ' check if section is missing
            If names Is Nothing Then
                Return Nothing
            End If

            ' prepare variable for key values
            Dim list As New ConfigList

            ' prepare variable for intermediate results
            Dim listItem As ConfigList

            ' get all keys from current section
            For i As Integer = 0 To names.Count - 1

                ' get kay values
                listItem = getConfigValues(section, names(i).ToString, onlyFirst)

                ' add values if found
                If Not listItem Is Nothing Then
                    ' add values to final list 
                    Dim item As IConfigListEnumerator = listItem.GetEnumerator
                    While item.MoveNext
                        ' Items are re-added under the outer section name, because in onlyFirst
                        ' mode the recursive call adds them under the key alone.
                        list.Add(section, item.Key, item.KeyId, item.Value)
                    End While
                End If

            Next

            ' In this branch a missing or empty section yields an empty list, never Nothing,
            ' because getChildrenNodeNames returns an empty list for an absent node.
            Return list

        End If

        ' check if specified section is available
        Dim sectionNode As XmlNode = findSection(section)

        ' if not, return nothing
        If sectionNode Is Nothing Then
            Return Nothing
        End If

        ' get key list
        Dim nodes As XmlNodeList = sectionNode.SelectNodes(key)

        ' check if key nodes are returned
        If nodes.Count = 0 Then
            ' No matching key is reported as Nothing rather than as an empty list, and the
            ' section-wide loop above skips such names.
            Return Nothing
        End If

        ' prepare variable for key values
        Dim configList As New ConfigList

        ' check if only first value need to be returned
        If onlyFirst = True Then

            ' get first node of selected nodes
            Dim firstNode As XmlNode = nodes.Item(0)

            ' add values
            configList.Add(key, CObj(firstNode.InnerText))

        Else

            ' add all key values
            For Each node As XmlNode In nodes
                ' Keys without an id attribute are reported with id -1. The id text must convert
                ' through CInt, so an id such as "abc" throws InvalidCastException instead of
                ' falling back to a default.
                configList.Add(section, key, CInt(getAttribute(node, "id", "-1")), CObj(node.InnerText))
            Next

        End If

        ' returning key list
        Return configList

    End Function

#End Region ' end GetValues

#Region "DeleteValues"

    ''' <summary>
    ''' Deletes a key list or the value from the section.
    ''' </summary>
    ''' <param name="section">Section of the keys.</param>
    ''' <param name="key">Key to delete.</param>
    ''' <param name="id">Gives if specified only this real key to be deleted.</param>
    ''' <param name="attribute">Gives if specified only this attribute to be deleted.</param>
    ''' <param name="save">If True, saves configuration file immediately.</param>
    ''' <returns>Boolean value with operation result.</returns>
    ''' <remarks>
    ''' Keys can be removed entirely, or selectively by attribute or ID only.
    ''' </remarks>
    Private Function deleteConfigValue(ByVal section As String, ByVal key As String, _
                ByVal id As String, ByVal attribute As String, ByVal save As Boolean) As Boolean
        ' checks for file existense
        If m_DoesExist = False Then
            Return False
        End If

        ' encode the section, key and attribute
        section = XmlConvert.TitleEncode(section)
        key = XmlConvert.TitleEncode(key)
        attribute = XmlConvert.TitleEncode(attribute)

        ' declare temporary variables
        Dim keyNode As XmlNode
        Dim keyNodes As XmlNodeList
        Dim sectionNode As XmlNode

        ' find the section
        sectionNode = findSection(section)

        ' if the section node is not found
        If sectionNode Is Nothing Then
            ' A missing section counts as success: there is nothing to delete, and no save
            ' happens.
            Return True
            ' we can assume there is nothing more to delete
        End If

        ' check if whole section needs to be deleted
        If key = "" Then
            ' declare root node
            Dim root As XmlNode
            ' Removal goes through the node at /configuration, the parent of every section
            ' findSection can return, since both use the same absolute path.
            root = m_Document.DocumentElement.SelectSingleNode("/configuration")

            ' handle section attribute deletedion
            If attribute = "" Then

                ' check if section is available
                If m_Document.DocumentElement.SelectSingleNode("/configuration/" & section) Is Nothing Then
                    ' This repeats the findSection lookup. Both resolve to the first section of
                    ' this name, so with duplicates only one is removed per call.
                    Return True
                End If

                ' remove section
                If root.RemoveChild(sectionNode) Is Nothing Then
                    Return False
                End If

            Else

                ' check if attribute is available
                If sectionNode.Attributes(attribute) Is Nothing Then
                    ' A missing attribute counts as success, the same as a missing section.
                    Return True
                End If

                ' remove section attribute
                If sectionNode.Attributes.RemoveNamedItem(attribute) Is Nothing Then
                    Return False
                End If

            End If

        Else

            ' check if key, or attribute is specified
            If key <> "" Or attribute <> "" Then

                ' check if all keys with this name need to be processed
                If id = "-1" Then

                    ' pick real keys
                    keyNodes = findKeyList(sectionNode, key, id)

                    ' check for the existense
                    If keyNodes Is Nothing OrElse keyNodes.Count = 0 Then
                        ' The "-1" id means every key with this name; finding none counts as
                        ' success.
                        Return True
                    End If

                    ' check if attribute is empty
                    If attribute = "" Then

                        ' delete all keys from the file
                        For Each keyNode In keyNodes
                            ' removing node
                            sectionNode.RemoveChild(keyNode)
                        Next

                        ' check for imaginary key
                        keyNode = sectionNode.SelectSingleNode(key)
                        ' Any node still matching the key name after removal counts as failure,
                        ' and the save below is skipped.
                        If Not keyNode Is Nothing Then
                            Return False
                        End If

                    ElseIf attribute <> "" Then
                        ' delete key attributes

                        ' delete all attributes
                        For Each keyNode In keyNodes
                            ' remove attribute
                            keyNode.Attributes.RemoveNamedItem(attribute)
                            ' checking if attribute is deleted
                            If keyNode.Attributes(attribute) Is Nothing = False Then
                                ' A failed removal returns before saving, but attributes already
                                ' removed from earlier keys stay removed in memory until the next
                                ' save writes them out.
                                Return False
                            End If
                        Next

                    End If

                Else

                    ' pick requested key
                    keyNode = findKey(sectionNode, key, id)

                    ' A specific id, or "" for the first key, addresses one key only.
                    If keyNode Is Nothing Then
                        Return True
                    End If

                    ' An empty attribute removes the whole key element. Otherwise only the named
                    ' attribute goes and the key stays.
                    If attribute = "" Then
                        ' remove key value
                        If sectionNode.RemoveChild(keyNode) Is Nothing Then
                            Return False
                        End If

                    ElseIf attribute <> "" Then
                        ' remove attribute
                        keyNode.Attributes.RemoveNamedItem(attribute)
                        ' checking if attribute is deleted
                        If keyNode.Attributes(attribute) Is Nothing = False Then
                            Return False
                        End If
                    End If

                End If

            End If

        End If

        ' if the save value is set
        If save = True Then

            ' save config file
            m_Document.Save(m_FilePath)

        End If

        ' returning result
        Return True

    End Function

#End Region ' end DeleteValues

#Region "WriteValues"

    ''' <summary>
    ''' Writes a string value to the key.
    ''' </summary>
    ''' <param name="section">Section of the key.</param>
    ''' <param name="key">Key to write.</param>
    ''' <param name="keyId">Gives key id if specified. If omitted key will be added as imaginary key.</param>
    ''' <param name="attribute">Gives attribute name if specified. If attribute, imaginary key, or key itself is missing they will be added.</param>
    ''' <param name="value">Value to write.</param>
    ''' <param name="save">If True, saves configuration file immediately.</param>
    ''' <returns>Boolean value with operation result.</returns>
    ''' <remarks>
    ''' Note that key name, which stores the value can be omitted. In that case its value would be assigned to section
    ''' </remarks>
    Private Function writeConfigValue(ByVal section As String, ByVal key As String, _
                                      ByVal keyId As String, _
                                      ByVal attribute As String, _
                                      ByVal value As String, _
                                      ByVal save As Boolean) As Boolean
        ' checks for file existense
        If m_DoesExist = False Then
            Return False
        End If

        ' encode the section, key and attribute
        section = XmlConvert.TitleEncode(section)
        key = XmlConvert.TitleEncode(key)
        attribute = XmlConvert.TitleEncode(attribute)

        ' temporary variables
        Dim node As XmlNode
        Dim sectionElement As XmlElement
        Dim nodeList As XmlNodeList
        Dim sectionNode As XmlNode

        ' try to find the section
        sectionNode = findSection(section)

        ' if the section node is still not found then create new
        If sectionNode Is Nothing Then
            ' A write to a missing section creates it first, so writes do not fail merely because
            ' the section is absent.
            sectionElement = m_Document.CreateElement(section)
            ' New sections are appended at the end of the document element, after any existing
            ' ones.
            sectionNode = m_Document.DocumentElement.AppendChild(sectionElement)

            ' double checking if child node is created
            sectionNode = m_Document.DocumentElement.SelectSingleNode("/configuration/" & section)
            ' This lookup uses the absolute /configuration path, so success here requires the root
            ' element to be named configuration.
            If sectionNode Is Nothing Then
                Return False
            End If
        End If

        ' checking if section attribute is specified
        If key = "" And attribute <> "" Then
            ' write attribute
            If writeAttribute(sectionNode, attribute, value) Is Nothing Then
                ' An empty key with an attribute writes to the section element itself; the value
                ' never becomes section text.
                Return False
            End If
        Else

            ' checking if real key id should be searched
            If keyId = "-1" Then

                ' get key nodes
                nodeList = findKeyList(sectionNode, key, keyId)

                ' check if specified key nodes are available or is it empty
                If nodeList Is Nothing OrElse nodeList.Count = 0 Then
                    ' add the imaginary key
                    node = createKey(sectionNode, key, "1", "")
                    ' In the "-1" branch node is set only when no key with this name existed, and
                    ' the new key gets id "1". When keys were found node stays Nothing, and every
                    ' key in nodeList is written further down.
                    If node Is Nothing Then
                        Return False
                    End If
                End If

            Else

                ' find existing or create non-existing key
                node = findKey(sectionNode, key, keyId)
                If node Is Nothing Then
                    ' if both key and key id are not specified we'll just add the imaginary key
                    If keyId = "" Then
                        ' With id "" and no key present, the new key gets no id attribute. Later
                        ' it is found only by first-key or "-1" lookups.
                        node = createKey(sectionNode, key, "", "")
                    Else
                        ' if key id is specified though, we'll add it as an attribute
                        node = createKey(sectionNode, key, keyId, "")
                    End If
                    ' make sure the key is created
                    If node Is Nothing Then
                        Return False
                    End If
                End If

            End If

            ' checking if we can simply write key value
            If node Is Nothing = False Then
                ' so we have one key only
                If attribute = "" Then
                    ' Setting InnerText replaces all child content of the key, including comments
                    ' or nested elements.
                    node.InnerText = value
                Else
                    ' write attribute
                    If writeAttribute(node, attribute, value) Is Nothing Then
                        Return False
                    End If
                End If
            Else
                ' and in this case loop is unavoidable
                For Each child As XmlNode In nodeList
                    ' checking if key itself or key attribute need to be assigned
                    If attribute = "" Then
                        ' just change key value
                        child.InnerText = value
                    Else
                        ' write attribute
                        If writeAttribute(child, attribute, value) Is Nothing Then
                            ' Writing stops at the first failing key. Earlier keys in the list
                            ' keep the new value in memory, while later ones keep the old value.
                            Return False
                        End If

                    End If
                Next
            End If

        End If

        ' saving if requested
        If save = True Then
            ' Only a fully successful write saves. The group writers pass save False and save once
            ' after the last item.
            m_Document.Save(m_FilePath)
        End If

        ' return result
        Return True

    End Function

    ''' <summary>
    ''' Writes attribute to the specified node.
    ''' </summary>
    ''' <param name="node">Usually the section or the key node.</param>
    ''' <param name="attribute">Attribute name.</param>
    ''' <param name="value">Value of the attribute.</param>
    ''' <returns>System.Xml.XmlAttribute that indicates attribute.</returns>
    ''' <remarks>
    ''' This function can be used to create new attributes as well
    ''' </remarks>
    Private Function writeAttribute(ByVal node As XmlNode, _
                ByVal attribute As String, ByVal value As String) As XmlAttribute
        ' encode the attribute name
        attribute = XmlConvert.TitleEncode(attribute)

        ' check if attribute is available
        Dim attrib As XmlAttribute = node.Attributes(attribute)
        ' An existing attribute is overwritten in place. A missing one is created and appended, so
        ' attribute order follows the order of first writes.
        If attrib Is Nothing Then

            ' create attribute in the section
            attrib = m_Document.CreateAttribute(attribute)

            ' add attribute to the node
            If node.Attributes.Append(attrib) Is Nothing Then
                Return attrib
            End If

        End If

        ' change the value
        attrib.InnerText = value
        Return attrib

    End Function

#End Region ' end WriteValue

#Region "Find and Create functions"

#Region "CreateKey"

    ''' <summary>
    ''' Creates a new key with key id under given parent node.
    ''' </summary>
    ''' <param name="parent">Parent node.</param>
    ''' <param name="key">Key name.</param>
    ''' <param name="id">Key id.</param>
    ''' <param name="value">Gives value to the key.</param>
    ''' <returns>System.Xml.XmlNode object of the created key.</returns>
    ''' <remarks>
    ''' Key names are stored as node name, key values are node values and their identifiers are node attributes.
    ''' </remarks>
    Private Function createKey(ByVal parent As XmlNode, ByVal key As String, _
                ByVal id As String, ByVal value As String) As XmlNode
        ' checks for parent node existense
        If parent Is Nothing Then
            Return Nothing
        End If

        ' encode the key
        key = XmlConvert.TitleEncode(key)

        ' create new node
        Dim node As XmlElement = m_Document.CreateElement(key)

        ' add the node
        Dim newNode As XmlNode = parent.AppendChild(node)

        ' check if node is created
        If newNode Is Nothing Then
            Return Nothing
        End If

        ' checking if key id is specified
        If id <> "" Then

            ' create attribute
            Dim attribute As XmlAttribute = m_Document.CreateAttribute("id")

            ' add the attribute
            If newNode.Attributes.Append(attribute) Is Nothing Then
                Return Nothing
            End If

            ' set the id value
            attribute.InnerText = id

        End If

        ' The key carries its id in the "id" attribute, the name that findKey matches and
        ' getConfigValues converts.
        Return newNode

    End Function

#End Region ' end CreateKey

#Region "findKey"

    ''' <summary>
    ''' Searches child xml node by name and id under specified node.
    ''' </summary>
    ''' <param name="parent">Root node.</param>
    ''' <param name="key">Key name to find.</param>
    ''' <param name="id">Real key id to find.</param>
    ''' <returns>System.Xml.XmlNode object with selected child node.</returns>
    ''' <remarks>
    ''' Finds key only in keys with given key name and id as xml node attribute.
    ''' </remarks>
    Private Function findKey(ByVal parent As XmlNode, ByVal key As String, _
                             ByVal id As String) As XmlNode
        ' encode the key
        key = XmlConvert.TitleEncode(key)

        ' checks for file existense
        If m_DoesExist = False Then
            Return Nothing
        End If

        ' checking if imaginary key ids are used
        If id = "-1" Then
            ' An id of "-1" is reserved to mean every key with this name, which only findKeyList
            ' serves. Here it always yields Nothing, so public reads and attribute reads given
            ' keyId -1 return their default.
            Return Nothing
        End If

        ' checks for parent node existense
        If parent Is Nothing Then
            Return Nothing
        End If

        ' checks for child node existense
        If parent.SelectNodes(key) Is Nothing Then
            Return Nothing
        End If

        ' checks for config values
        Dim nodes As XmlNodeList = parent.SelectNodes(key)
        ' Ids are matched further down as plain text against the id attribute. For example keyId 7
        ' becomes "7", which matches id="7" but not id="07".
        If nodes.Count = 0 Then
            Return Nothing
        End If

        ' check if no id is specified
        If id = "" Then

            ' pick firts node
            Dim firstNode As XmlNode = nodes.Item(0)
            ' An empty id selects the first key of this name whatever its id. This is how the
            ' interface members and ini-compatible writes address a key.
            Return firstNode

        End If

        ' current attribute
        Dim attribute As XmlAttribute

        ' loop through the children
        For Each child As XmlNode In nodes

            ' get id value
            attribute = child.Attributes("id")

            ' check if id attribute exists
            If attribute Is Nothing = False Then

                ' checks for key id value
                If attribute.InnerText = id Then

                    ' pick the node
                    Return child

                End If

            End If
        Next

        ' return nothing if key is not found
        Return Nothing

    End Function

    ''' <summary>
    ''' Searches section node.
    ''' </summary>
    ''' <param name="section">Section to search.</param>
    ''' <returns>System.Xml.XmlNode object of the section.</returns>
    Private Function findSection(ByVal section As String) As XmlNode
        ' checks for file existense
        If m_DoesExist = False Then
            Return Nothing
        End If

        ' encode the section
        section = XmlConvert.TitleEncode(section)

        ' try to find the section
        Dim node As XmlNode = m_Document.DocumentElement.SelectSingleNode("/configuration/" & section)

        ' With duplicate section elements SelectSingleNode returns only the first, so every read,
        ' write and delete works on that one.
        Return node

    End Function

#End Region ' end findKey

#Region "findKeys"

    ''' <summary>
    ''' Searches all keys with given names and ids.
    ''' </summary>
    ''' <param name="parent">Parent node.</param>
    ''' <param name="key">Key to search.</param>
    ''' <param name="id">Key ID to search.</param>
    ''' <returns>XmlNodeList with matching nodes.</returns>
    Private Function findKeyList(ByVal parent As XmlNode, ByVal key As String, ByVal id As String) As XmlNodeList
        ' encode the key
        key = XmlConvert.TitleEncode(key)

        ' checks for file existense
        If m_DoesExist = False Then
            Return Nothing
        End If

        ' only real id can be used with this function
        If id <> "-1" Then
            ' This mirrors findKey: a list comes back only for the "-1" id. A caller passing "" or
            ' a real id gets Nothing and has to go through findKey.
            Return Nothing
        End If

        ' we can't find anything without valid parent
        If parent Is Nothing Then
            Return Nothing
        End If

        ' get keys from the node
        Dim nodes As XmlNodeList = parent.SelectNodes(key)

        ' now the result can be returned. it could be even empty.
        Return nodes

    End Function

#End Region ' end findKeys

#End Region ' end Find and Create functions

#Region "Group writing function"

    ''' <summary>
    ''' Writes group of key values to the file.
    ''' </summary>
    ''' <param name="configList">Object which stores configuration items.</param>
    ''' <param name="clearFile">Boolean value which tells to remove all keys and ids before writing.</param>
    ''' <param name="iniCompatible">Boolean value to use key id or not.</param>
    ''' <returns>Boolean value with operation result.</returns>
    ''' <remarks>
    ''' It's allows only string to be used as value.
    ''' </remarks>
    Private Function writeConfigList(ByVal configList As ConfigList, _
                                     ByVal clearFile As Boolean, ByVal iniCompatible As Boolean) As Boolean
        ' checks for file existense
        If m_DoesExist = False Then
            Return False
        End If

        ' Clearing goes through DeleteAll, which saves the emptied file before any item is
        ' written. If a later item fails, the file on disk is left without sections.
        If clearFile = True Then

            ' removing all keys
            If DeleteAll() = False Then
                Return False
            End If

        End If

        ' saving each item
        For Each item As ConfigItem In configList
            Dim keyId As String
            If iniCompatible = True Then
                ' Ini-compatible writes use an empty id, so all items with the same section and
                ' key land on the first such key. For example, items k id 1 "a" and k id 2 "b"
                ' leave a single key holding "b".
                keyId = ""
            Else
                ' Otherwise the item's id is used as text. An item with KeyId -1 writes every key
                ' of that name, and any other id creates or updates the key with that id
                ' attribute.
                keyId = item.KeyId.ToString
            End If

            Dim value As String
            If item.Value Is Nothing Then
                ' A Nothing value is stored as empty text rather than skipped.
                value = ""
            Else
                value = item.Value.ToString
            End If

            ' Items are written with save False. The single save below runs only if every item
            ' succeeded, and a failure leaves the earlier items only in memory.
            If writeConfigValue(item.Section, item.Key, keyId, "", value, False) = False Then
                Return False
            End If
        Next

        ' saving file
        m_Document.Save(m_FilePath)

        Return True

    End Function

#End Region ' end Group writing function

#End Region ' end internal functions

#End Region ' end private members

#Region "public methods"

#Region "core methods"

#Region "properties"

    ''' <summary>
    ''' Gets the path to the file.
    ''' </summary>
    Public ReadOnly Property FilePath() As String Implements IConfigFile.FilePath
        Get
            ' return the file path
            Return m_FilePath
        End Get
    End Property

    ''' <summary>
    ''' Gets whether configuration file exists.
    ''' </summary>
    Public ReadOnly Property FileExist() As Boolean Implements IConfigFile.FileExist
        Get
            ' True only after the constructor loaded the file; a present but unparsable file
            ' reports False.
            Return m_DoesExist
        End Get
    End Property

#End Region 'end properties

#Region "delete methods"

    ''' <summary>
    ''' Deletes all sections in the file.
    ''' </summary>
    ''' <returns>Boolean value with operation result.</returns>
    Public Function DeleteAll() As Boolean Implements IConfigFile.DeleteAll
        ' check for file existense
        If m_DoesExist = False Then
            Return False
        End If

        ' get file sections
        Dim configList As ConfigList = GetSectionNames()
        If configList Is Nothing Then
            Return True
        End If

        ' enumerate through configList items and delete sections
        Dim item As ConfigItem
        ' Section names come back unique, and each delete removes only the first section of that
        ' name. Any duplicate section elements beyond the first remain.
        For Each item In configList
            ' notice empty key field
            If deleteConfigValue(item.Section, "", "", "", False) = False Then
                ' A failure stops the loop before the save, so sections already removed are gone
                ' only in memory.
                Return False
            End If
        Next

        ' saving file
        m_Document.Save(m_FilePath)

        ' return result
        Return True

    End Function

    ''' <summary>
    ''' Deletes given section from the file along with the values.
    ''' </summary>
    ''' <param name="section">Section to delete.</param>
    ''' <returns>Boolean value with operation result.</returns>
    Public Function DeleteSection(ByVal section As String) As Boolean Implements IConfigFile.DeleteSection
        ' delete value
        Return deleteConfigValue(section, "", "", "", True)
    End Function

    ''' <summary>
    ''' Deletes given key along with the values  on the section.
    ''' </summary>
    ''' <param name="section">Section to delete.</param>
    ''' <param name="key">Key to delete.</param>
    ''' <returns>Boolean value with operation result.</returns>
    Private Function IConfigFile_DeleteKey(ByVal section As String, ByVal key As String) As Boolean Implements IConfigFile.DeleteKey
        ' delete value
        Return deleteConfigValue(section, key, "", "", True)
    End Function

#End Region ' end delete methods

#Region "get methods"

    ''' <summary>
    ''' Get boolean value from the key.
    ''' </summary>
    ''' <param name="section">Section of the key.</param>
    ''' <param name="key">Key to get.</param>
    ''' <param name="default">Gives default value in case of fail.</param>
    ''' <returns>Boolean value with result.</returns>
    ''' <remarks>
    ''' Any non-zero value returns by function would be converted to boolean "True", zero value would be converted to "False".
    ''' </remarks>
    Public Function GetBoolean(ByVal section As String, ByVal key As String, ByVal [default] As Boolean) As Boolean Implements IConfigFile.GetBoolean
        ' get value
        Dim result As String = getKeyValue(section, key, "", CType([default], String))

        ' convert to boolean
        Return CType(result, Boolean)

    End Function

    ''' <summary>
    ''' Get integer value from the key.
    ''' </summary>
    ''' <param name="section">Section of the key.</param>
    ''' <param name="key">Key to get.</param>
    ''' <param name="default">Gives default value in case of fail.</param>
    ''' <returns>Integer value with result.</returns>
    Public Function GetInteger(ByVal section As String, ByVal key As String, ByVal [default] As Integer) As Integer Implements IConfigFile.GetInteger
        ' get value
        Dim result As String = getKeyValue(section, key, "", CType([default], String))

        ' convert to integer
        Return CType(result, Integer)

    End Function

    ''' <summary>
    ''' Get string value from the key.
    ''' </summary>
    ''' <param name="section">Section of the key.</param>
    ''' <param name="key">Key to get.</param>
    ''' <param name="default">Gives default value in case of fail.</param>
    ''' <returns>String value with result.</returns>
    Public Function GetString(ByVal section As String, ByVal key As String, ByVal [default] As String) As String Implements IConfigFile.GetString
        ' get value
        Return getKeyValue(section, key, "", [default])

    End Function

#End Region ' end get functions

#Region "write methods"

    ''' <summary>
    ''' Writes boolean value to the section key.
    ''' </summary>
    ''' <param name="section">Section name of the key.</param>
    ''' <param name="key">Key to write.</param>
    ''' <param name="value">Value to write.</param>
    ''' <returns>Boolean value with operation result.</returns>
    ''' <remarks>
    ''' Converts boolean value to "1" value with "True" and to "0" value with "False".
    ''' </remarks>
    Private Function IConfigFile_WriteBoolean(ByVal section As String, ByVal key As String, ByVal value As Boolean) As Boolean Implements IConfigFile.WriteBoolean
        ' convert boolean to string
        ' True = 1, False = 0
        Return writeConfigValue(section, key, "", "", CType(Math.Abs(CType(value, Integer)), String), True)
    End Function

    ''' <summary>
    ''' Writes integer value to the section key.
    ''' </summary>
    ''' <param name="section">Section name of the key.</param>
    ''' <param name="key">Key to write.</param>
    ''' <param name="value">Value to write.</param>
    ''' <returns>Boolean value with operation result.</returns>
    ''' <remarks>
    ''' Converts integer value to "System.String" type.
    ''' </remarks>
    Private Function IConfigFile_WriteInteger(ByVal section As String, ByVal key As String, ByVal value As Integer) As Boolean Implements IConfigFile.WriteInteger
        ' convert integer to string
        Return writeConfigValue(section, key, "", "", CType(value, String), True)
    End Function

    ''' <summary>
    ''' Writes string value to the section key.
    ''' </summary>
    ''' <param name="section">Section name of the key.</param>
    ''' <param name="key">Key to write.</param>
    ''' <param name="value">Value to write.</param>
    ''' <returns>Boolean value with operation result.</returns>
    Private Function IConfigFile_WriteString(ByVal section As String, ByVal key As String, ByVal value As String) As Boolean Implements IConfigFile.WriteString
        ' The interface form passes an empty id. Only the first key of this name is written, or a
        ' new key without an id attribute is created.
        Return writeConfigValue(section, key, "", "", value, True)
    End Function

#End Region ' end write methods

#Region "group write function"

    ''' <summary>
    ''' Writes group of strings to the config file.
    ''' </summary>
    ''' <param name="configList">Configuration list to save.</param>
    ''' <param name="clearFile">If True then remove all keys from the file before writing.</param>
    ''' <returns>Boolean value with operation result.</returns>
    Private Function IConfigFile_WriteAll(ByVal configList As ConfigList, ByVal clearFile As Boolean) As Boolean Implements IConfigFile.WriteAll
        ' The interface form is ini-compatible: item ids are ignored and each key name maps to one
        ' element.
        Return writeConfigList(configList, clearFile, True)
    End Function

#End Region ' end group write function

#Region "list methods"

    ''' <summary>
    ''' Gets all section names where each section has individual ini file line.
    ''' </summary>
    ''' <returns>ConfigList object with section list.</returns>
    Public Function GetSectionNames() As ConfigList Implements IConfigFile.GetSectionNames
        ' get section node names
        Dim arrayList As ArrayList = getChildrenNodeNames("root", True)

        ' check for empty nodes
        If arrayList Is Nothing Then
            ' Nothing here means the file did not load. A loaded file with no sections gives an
            ' empty list.
            Return Nothing
        End If

        ' preparing to work with config list
        Dim configList As New ConfigList

        ' fill up the array with values
        For i As Integer = 0 To arrayList.Count - 1
            ' Only names are added, taken from the document element's children, once each and in
            ' document order.
            configList.Add(arrayList(i).ToString)
        Next

        ' returning result
        Return configList
    End Function

    ''' <summary>
    ''' Get all keys names of the section.
    ''' </summary>
    ''' <param name="section">Section of the keys.</param>
    ''' <returns>ConfigList object with key list.</returns>
    Private Function IConfigFile_GetKeyNames(ByVal section As String) As ConfigList Implements IConfigFile.GetKeyNames
        ' get key node names
        Dim arrayList As ArrayList = getChildrenNodeNames(section, True)

        ' check for empty nodes
        If arrayList Is Nothing Then
            Return Nothing
        End If

        ' preparing to work with config list
        Dim configList As New ConfigList

        ' fill up the array with values
        For Each keyName In arrayList
            configList.Add(section, keyName.ToString)
        Next

        ' returning result
        Return configList

    End Function

    ''' <summary>
    ''' Gets all keys from section.
    ''' </summary>
    ''' <param name="section">Current section.</param>
    ''' <returns>Config list with values.</returns>
    Private Function IConfigFile_GetSection(ByVal section As String) As ConfigList Implements IConfigFile.GetSection
        ' The interface form reads only the first element of each key name, so repeated keys
        ' contribute one value and no id.
        Return getConfigValues(section, "", True)
    End Function

    ''' <summary>
    ''' Gets all values from all sections.
    ''' </summary>
    ''' <returns>Config list with values.</returns>
    ''' <remarks>Key values without section are not supported</remarks>
    Private Function IConfigFile_GetAll() As ConfigList Implements IConfigFile.GetAll
        ' preparing to work with section list
        Dim sectionNames As ConfigList

        ' getting section names
        sectionNames = GetSectionNames()

        ' check for empty list
        If sectionNames Is Nothing Then
            Return Nothing
        End If

        ' get section enumerator
        Dim sectionEnum As IConfigListEnumerator = sectionNames.GetEnumerator

        ' preparing to work with final result
        Dim configAllList As New ConfigList

        ' processing each section
        While sectionEnum.MoveNext

            Dim sectionName As String = sectionEnum.Section

            ' variable which stores items from current section
            Dim configSectionItems As ConfigList

            ' get values from the section
            configSectionItems = IConfigFile_GetSection(sectionName)

            ' add values to all list
            Dim keyValue As IConfigListEnumerator = configSectionItems.GetEnumerator
            ' With an empty key, getConfigValues returns Nothing only when nothing is loaded,
            ' which GetSectionNames has already ruled out.
            While keyValue.MoveNext
                ' Items are copied without KeyId, matching the first-value-only section read
                ' above.
                configAllList.Add(sectionName, keyValue.Key, keyValue.Value)
            End While

        End While

        ' return final list with section key values
        Return configAllList

    End Function

#End Region ' end list methods

#End Region ' end core methods

#Region "multi methods"

#Region "create methods"

    ''' <summary>
    ''' Creates Xml configuration file.
    ''' </summary>
    ''' <param name="Path">Full configuration path.</param>
    ''' <returns>True if created successfully. False otherwise.</returns>
    Public Shared Function CreateConfigFile(ByVal Path As String) As Boolean

        ' check for file existense
        If System.IO.File.Exists(Path) = True Then
            ' ask the user if he really wants to override the file
            If MsgBox("Xml config file already exists. Would you like to override it?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                ' exiting
                Return True
            End If
        End If

        ' write all settings
        Dim xWrite As XmlTextWriter = Nothing
        Try
            ' Declining the overwrite above returns True with the existing file untouched, so True
            ' means a file is there, not that one was written. The declaration names ISO-8859-2,
            ' the encoding the text is written in.
            xWrite = New XmlTextWriter(Path, System.Text.Encoding.GetEncoding("ISO-8859-2"))
            With xWrite
                .Formatting = Formatting.Indented     'Setup indenting to make config file nice and readable
                .Indentation = 4
                .IndentChar = " "c                      'Character to indent with
                ' False writes standalone="no" in the declaration.
                .WriteStartDocument(False)
                .WriteComment("Store configuration data")
                ' The root must be named configuration, because findSection, deleteConfigValue and
                ' writeConfigValue all address sections through the absolute path /configuration/.
                .WriteStartElement("configuration") ' write root element
                .WriteStartElement("section") ' write section element
                ' A placeholder section named section, holding one key named key, gives a file
                ' that opens and lists at once.
                .WriteStartElement("key") ' write key element
                .WriteComment("edit configuration data here") ' write comment
                .WriteEndElement() ' write end key element
                .WriteEndElement() ' write end section element
                .WriteEndElement() ' write end root element

                'write it
                .Close()
            End With
        Catch ex As Exception
            ' Any exception while writing, such as an unwritable path, is shown in a dialog and
            ' turned into False. A writer already opened is closed, so the file is not left locked.
            If xWrite IsNot Nothing Then xWrite.Close()
            MsgBox("Unable to create file.", MsgBoxStyle.Critical)
            Return False
        End Try

        ' returning result
        Return True

    End Function

#End Region

    ''' <summary>
    ''' Opens Xml configuration file.
    ''' </summary>
    ''' <param name="filePath">Full configuration path.</param>
    Public Sub New(ByVal filePath As String)

        ' remember the file path
        m_FilePath = filePath

        ' checking if file exists
        If System.IO.File.Exists(m_FilePath) = False Then
            ' ask the user if he wants create a new config file
            If MsgBox("Xml config file is not found. Would you like to create it?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' create config file
                If CreateConfigFile(m_FilePath) = False Then
                    ' if creation failed
                    m_DoesExist = False
                End If
            End If

        End If

        ' try to load the configuration file
        Try
            ' External resources the document refers to, such as a DTD, are not resolved during
            ' Load.
            m_Document.XmlResolver = Nothing
            ' Load runs whether or not the file was just created. When creation is declined or
            ' fails, this ends in the load failure below.
            m_Document.Load(m_FilePath)
        Catch ex As Exception
            ' if unable to load
            MsgBox("Unable to load file.", MsgBoxStyle.Critical)
            ' m_DoesExist tracks a successful load. A file that exists but is not well-formed XML
            ' also ends here, and every operation then returns its default, False or Nothing.
            m_DoesExist = False
            Exit Sub
        End Try

        ' set the file existence property
        m_DoesExist = True

    End Sub


#Region "get functions"

#Region "GetValue functions"

    ''' <summary>
    ''' Get boolean value of the key.
    ''' </summary>
    ''' <param name="section">Section of the key.</param>
    ''' <param name="key">Key to get.</param>
    ''' <param name="keyId">Gives key id if specified. If omitted actual key id will be used.</param>
    ''' <param name="default">Gives default value in case of fail.</param>
    ''' <returns>Boolean value with result.</returns>
    Public Function GetBoolean(ByVal section As String, ByVal key As String, ByVal keyId As Integer, _
                               ByVal [default] As Boolean) As Boolean
        ' get value
        Dim result As String = getKeyValue(section, key, CType(keyId, String), CType([default], String))

        ' convert to boolean
        Return CType(result, Boolean)

    End Function

    ''' <summary>
    ''' Get integer value of the key.
    ''' </summary>
    ''' <param name="section">Section of the key.</param>
    ''' <param name="key">Key to get.</param>
    ''' <param name="keyId">Gives key id if specified. If omitted actual key id will be used.</param>
    ''' <param name="default">Gives default value in case of fail.</param>
    ''' <returns>Integer value with result.</returns>
    Public Function GetInteger(ByVal section As String, ByVal key As String, ByVal keyId As Integer, _
                               ByVal [default] As Integer) As Integer
        ' get value
        Dim result As String = getKeyValue(section, key, CType(keyId, String), CType([default], String))

        ' convert to integer
        Return CType(result, Integer)
    End Function

    ''' <summary>
    ''' Get string value of the key.
    ''' </summary>
    ''' <param name="section">Section of the key.</param>
    ''' <param name="key">Key to get.</param>
    ''' <param name="keyId">Gives key id if specified. If omitted actual key id will be used.</param>
    ''' <param name="default">Gives default value in case of fail.</param>
    ''' <returns>String value with result.</returns>
    Public Function GetString(ByVal section As String, ByVal key As String, ByVal keyId As Integer, _
                              ByVal [default] As String) As String
        ' get value
        Return getKeyValue(section, key, CType(keyId, String), [default])
    End Function

#End Region ' end GetValue functions

#End Region ' end get functions


#Region "write functions"

#Region "WriteValue functions"

    ''' <summary>
    ''' Writes boolean value to the section key.
    ''' </summary>
    ''' <param name="section">Section name of the key.</param>
    ''' <param name="key">Key to write.</param>
    ''' <param name="value">Value to write.</param>
    ''' <returns>Boolean value with operation result.</returns>
    ''' <remarks>
    ''' Converts boolean value to "1" value with "True" and to "0" value with "False".
    ''' </remarks>
    Public Function WriteBoolean(ByVal section As String, ByVal key As String, ByVal value As Boolean) As Boolean
        ' convert boolean to string
        ' True = 1, False = 0
        Return writeConfigValue(section, key, "-1", "", CType(Math.Abs(CType(value, Integer)), String), True)
    End Function

    ''' <summary>
    ''' Writes boolean value to the section key.
    ''' </summary>
    ''' <param name="section">Section name of the key.</param>
    ''' <param name="key">Key to write.</param>
    ''' <param name="keyId">Gives key id if specified. If omitted key will be added as imaginary key.</param>
    ''' <param name="value">Value to write.</param>
    ''' <returns>Boolean value with operation result.</returns>
    Public Function WriteBoolean(ByVal section As String, ByVal key As String, ByVal keyId As Integer, ByVal value As Boolean) As Boolean
        ' convert boolean to string
        ' True = 1, False = 0
        Return writeConfigValue(section, key, CType(keyId, String), "", CType(Math.Abs(CType(value, Integer)), String), True)
    End Function

    ''' <summary>
    ''' Writes integer value to the section key.
    ''' </summary>
    ''' <param name="section">Section name of the key.</param>
    ''' <param name="key">Key to write.</param>
    ''' <param name="value">Value to write.</param>
    ''' <returns>Boolean value with operation result.</returns>
    ''' <remarks>
    ''' Converts integer value to "System.String" type.
    ''' </remarks>
    Public Function WriteInteger(ByVal section As String, ByVal key As String, ByVal value As Integer) As Boolean
        ' convert integer to string
        Return writeConfigValue(section, key, "-1", "", CType(value, String), True)
    End Function

    ''' <summary>
    ''' Writes integer value to the section key.
    ''' </summary>
    ''' <param name="section">Section name of the key.</param>
    ''' <param name="key">Key to write.</param>
    ''' <param name="keyId">Gives key id if specified. If omitted key will be added as imaginary key.</param>
    ''' <param name="value">Value to write.</param>
    ''' <returns>Boolean value with operation result.</returns>
    Public Function WriteInteger(ByVal section As String, ByVal key As String, ByVal keyId As Integer, ByVal value As Integer) As Boolean
        ' convert integer to string
        Return writeConfigValue(section, key, CType(keyId, String), "", CType(value, String), True)
    End Function

    ''' <summary>
    ''' Writes string value to the section key.
    ''' </summary>
    ''' <param name="section">Section name of the key.</param>
    ''' <param name="key">Key to write.</param>
    ''' <param name="value">Value to write.</param>
    ''' <returns>Boolean value with operation result.</returns>
    Public Function WriteString(ByVal section As String, ByVal key As String, ByVal value As String) As Boolean
        ' Public overloads without an id pass "-1", so they write every key with this name,
        ' creating one with id "1" if none exists. The interface WriteString passes "" and touches
        ' only the first key.
        Return writeConfigValue(section, key, "-1", "", value, True)
    End Function

    ''' <summary>
    ''' Writes string value to the section key.
    ''' </summary>
    ''' <param name="section">Section name of the key.</param>
    ''' <param name="key">Key to write.</param>
    ''' <param name="keyId">Gives key id if specified. If omitted key will be added as imaginary key.</param>
    ''' <param name="value">Value to write.</param>
    ''' <returns>Boolean value with operation result.</returns>
    Public Function WriteString(ByVal section As String, ByVal key As String, ByVal keyId As Integer, ByVal value As String) As Boolean
        ' A keyId of -1 becomes "-1" and writes every key with this name, the same as the overload
        ' without an id. Any other number addresses only the key whose id attribute equals its
        ' text, and creates it when absent.
        Return writeConfigValue(section, key, CType(keyId, String), "", value, True)
    End Function


#End Region

#End Region ' end write functions

#Region "delete functions"

#Region "DeleteValue functions"

    ''' <summary>
    ''' Deletes given key from given section.
    ''' </summary>
    ''' <param name="section">Section of the key.</param>
    ''' <param name="key">Key to delete.</param>
    ''' <param name="keyId">Gives key id if specified. If omitted actual key id will be used.</param>
    ''' <returns>Boolean value with operation result.</returns>
    Public Function DeleteKey(ByVal section As String, ByVal key As String, ByVal keyId As Integer) As Boolean
        ' delete value
        Return deleteConfigValue(section, key, CType(keyId, String), "", True)
    End Function

    ''' <summary>
    ''' Deletes given key along with all its values on the section.
    ''' </summary>
    ''' <param name="section">Section of the key.</param>
    ''' <param name="key">Key to delete.</param>
    ''' <returns>Boolean value with operation result.</returns>
    Public Function DeleteKey(ByVal section As String, ByVal key As String) As Boolean
        ' delete value
        Return deleteConfigValue(section, key, "-1", "", True)
    End Function

#End Region ' end delete functions

#End Region

#Region "list functions"

#Region "internal listing functions"

    ''' <summary>
    ''' Gets all keys without key ids associated with section.
    ''' </summary>
    ''' <param name="section">Current section.</param>
    ''' <returns>ConfigList with keys.</returns>
    Public Function GetKeyNames(ByVal section As String) As ConfigList
        ' get key node names
        Dim arrayList As ArrayList = getChildrenNodeNames(section, False)

        ' check for empty nodes
        If arrayList Is Nothing Then
            Return Nothing
        End If

        ' preparing to work with config list
        Dim configList As New ConfigList

        ' fill up the array with values
        For Each keyName In arrayList
            ' Names are not made unique here. A key repeated three times, for example with ids 1,
            ' 2 and 3, appears three times, whereas the interface GetKeyNames lists it once.
            configList.Add(section, keyName.ToString)
        Next

        ' returning result
        Return configList
    End Function

#End Region ' end listing functions

#Region "GetAll-list functions"

    ''' <summary>
    ''' Gets all values from the section.
    ''' </summary>
    ''' <param name="section">Section to be processed.</param>
    ''' <returns>Config list with values.</returns>
    ''' <remarks>Key values without section are not supported</remarks>
    Public Function GetSection(ByVal section As String) As ConfigList
        ' This form reads every key element with its id. Keys without an id attribute come back
        ' with id -1.
        Return getConfigValues(section, "", False)
    End Function

#End Region ' end GetAll-list functions

#Region "GetKey-list function"

    ''' <summary>
    ''' Get values from the key.
    ''' </summary>
    ''' <param name="section">Section of the key.</param>
    ''' <param name="key">Key name to get values from.</param>
    ''' <returns>ConfigList object with values.</returns>
    Public Function GetKey(ByVal section As String, ByVal key As String) As ConfigList
        ' Even when the key repeats, only the first element's text is returned, added under the
        ' key name without a section or id.
        Return getConfigValues(section, key, True)
    End Function

#End Region ' end GetKey-list function

#Region "GetAll-double-list function"

    ''' <summary>
    ''' Gets all keys with their keyIds and values.
    ''' </summary>
    ''' <returns>ConfigList with values.</returns>
    Public Function GetAll() As ConfigList
        ' get section names
        Dim configSections As ConfigList = GetSectionNames()

        If configSections Is Nothing Then
            Return Nothing
        End If

        ' get section enumerator
        Dim sectionEnum As IConfigListEnumerator = configSections.GetEnumerator

        Dim configList As New ConfigList

        ' process each section
        While sectionEnum.MoveNext
            Dim sectionName As String = sectionEnum.Section

            ' get keys in the section
            Dim configKeyList As ConfigList = GetSection(sectionName)

            Dim setting As IConfigListEnumerator = configKeyList.GetEnumerator
            While setting.MoveNext
                ' Unlike the interface GetAll, this carries over the id of each key.
                configList.Add(sectionName, setting.Key, setting.KeyId, setting.Value)
            End While

        End While

        ' returning available settings
        Return configList

    End Function

#End Region ' end GetAll-double-list function

#Region "group write function"

    ''' <summary>
    ''' Writes group of key values with their key ids to the config file.
    ''' </summary>
    ''' <param name="configList">Configuration list to save.</param>
    ''' <param name="clearFile">If True then remove all keys from the file before writing.</param>
    ''' <returns>Boolean value with operation result.</returns>
    Public Function WriteAll(ByVal configList As ConfigList, ByVal clearFile As Boolean) As Boolean
        ' This form keeps item ids, writing each item to the key whose id attribute matches.
        Return writeConfigList(configList, clearFile, False)
    End Function

#End Region ' end group write function

#End Region ' end listing functions

#End Region ' end multi methods

#Region "specific methods"

    ''' <summary>
    ''' Gets attribute value of the section.
    ''' </summary>
    ''' <param name="section">Section of the key.</param>
    ''' <param name="attribute">Gives attribute name to be searched in the section.</param>
    ''' <param name="default">Gives default value in case of fail.</param>
    ''' <returns>System.String value with result.</returns>
    ''' <remarks>
    ''' Attributes can be assigned to all sections, keys and imaginary keys
    ''' </remarks>
    Public Overloads Function GetSectionAttribute(ByVal section As String, _
                ByVal attribute As String, ByVal [default] As String) As String

        ' get section node
        Dim node As XmlNode = findSection(section)

        ' return default if empty
        If node Is Nothing Then
            Return [default]
        End If

        ' get attribute
        Return getAttribute(node, attribute, [default])

    End Function

    ''' <summary>
    ''' Gets attribute value of the key.
    ''' </summary>
    ''' <param name="section">Section of the key.</param>
    ''' <param name="key">Key to get.</param>
    ''' <param name="attribute">Gives attribute name to be searched in the key.</param>
    ''' <param name="default">Gives default value in case of fail.</param>
    ''' <returns>System.String value with result.</returns>
    ''' <remarks>
    ''' Attributes can be assigned to all sections, keys and imaginary keys
    ''' </remarks>
    Public Overloads Function GetKeyAttribute(ByVal section As String, ByVal key As String, _
                ByVal attribute As String, ByVal [default] As String) As String

        ' get section node
        Dim sectionNode As XmlNode = findSection(section)

        ' return default if empty
        If sectionNode Is Nothing Then
            Return [default]
        End If

        ' get key node
        Dim keyNode As XmlNode = findKey(sectionNode, key, "")

        ' return default if empty
        If keyNode Is Nothing Then
            ' This form passes an empty id, so the attribute is read from the first key of this
            ' name.
            Return [default]
        End If

        ' get attribute
        Return getAttribute(keyNode, attribute, [default])

    End Function

    ''' <summary>
    ''' Gets attribute value of the key.
    ''' </summary>
    ''' <param name="section">Section of the key.</param>
    ''' <param name="key">Key to get.</param>
    ''' <param name="keyId">Gives key id if specified. If omitted actual key id will be used.</param>
    ''' <param name="attribute">Gives attribute name to be searched in the key.</param>
    ''' <param name="default">Gives default value in case of fail.</param>
    ''' <returns>System.String value with result.</returns>
    ''' <remarks>
    ''' Attributes can be assigned to all sections, keys and imaginary keys
    ''' </remarks>
    Public Overloads Function GetKeyAttribute(ByVal section As String, ByVal key As String, ByVal keyId As Integer, _
                ByVal attribute As String, ByVal [default] As String) As String

        ' get section node
        Dim sectionNode As XmlNode = findSection(section)

        ' return default if empty
        If sectionNode Is Nothing Then
            Return [default]
        End If

        ' get key node
        Dim keyNode As XmlNode = findKey(sectionNode, key, CType(keyId, String))

        ' return default if empty
        If keyNode Is Nothing Then
            ' A keyId of -1 never finds a key and returns the default. Other ids match against the
            ' key's id attribute text.
            Return [default]
        End If

        ' get attribute
        Return getAttribute(keyNode, attribute, [default])

    End Function

    ''' <summary>
    ''' Writes a string value to the section attribute.
    ''' </summary>
    ''' <param name="section">Section of the section attribute.</param>
    ''' <param name="attribute">Attribute name. If attribute, imaginary key, or key itself is missing they will be added.</param>
    ''' <param name="value">Value to write.</param>
    ''' <returns>Boolean value with operation result.</returns>
    Public Overloads Function WriteSectionAttribute(ByVal section As String, _
                                      ByVal attribute As String, _
                                      ByVal value As String) As Boolean
        ' write the value
        Return writeConfigValue(section, "", "-1", attribute, value, True)
    End Function

    ''' <summary>
    ''' Writes a string value to the key attribute.
    ''' </summary>
    ''' <param name="section">Section of the key.</param>
    ''' <param name="key">Key to write.</param>
    ''' <param name="attribute">Attribute name. If attribute, imaginary key, or key itself is missing they will be added.</param>
    ''' <param name="value">Value to write.</param>
    ''' <returns>Boolean value with operation result.</returns>
    Public Overloads Function WriteKeyAttribute(ByVal section As String, _
                                      ByVal key As String, _
                                      ByVal attribute As String, _
                                      ByVal value As String) As Boolean
        ' write the value
        Return writeConfigValue(section, key, "-1", attribute, value, True)
    End Function

    ''' <summary>
    ''' Writes a string value to the key attribute.
    ''' </summary>
    ''' <param name="section">Section of the key.</param>
    ''' <param name="key">Key to write.</param>
    ''' <param name="keyId">Gives key id if specified. If omitted key will be added as imaginary key.</param>
    ''' <param name="attribute">Attribute name. If attribute, imaginary key, or key itself is missing they will be added.</param>
    ''' <param name="value">Value to write.</param>
    ''' <returns>Boolean value with operation result.</returns>
    Public Overloads Function WriteKeyAttribute(ByVal section As String, _
                                      ByVal key As String, _
                                      ByVal keyId As Integer, _
                                      ByVal attribute As String, _
                                      ByVal value As String) As Boolean
        ' write the value
        Return writeConfigValue(section, key, CType(keyId, String), attribute, value, True)
    End Function

    ''' <summary>
    ''' Writes group of key values to the file.
    ''' </summary>
    ''' <param name="section">Section of the config values.</param>
    ''' <param name="configList">Object which stores configuration items.</param>
    ''' <param name="clearSection">Boolean value which tells to remove only all keys and ids of the section before writing.</param>
    ''' <returns>Boolean value with operation result.</returns>
    ''' <remarks>
    ''' It's allows only string to be used as value.
    ''' </remarks>
    Public Overloads Function WriteSection(ByVal section As String, ByVal configList As ConfigList, _
                                           ByVal clearSection As Boolean) As Boolean

        ' checks for file existense
        If m_DoesExist = False Then
            Return False
        End If

        ' get enumerator
        Dim configEnum As IConfigListEnumerator = configList.GetEnumerator

        ' clear the section before writing
        If clearSection = True Then
            ' removing all keys
            If DeleteSection(section) = False Then
                ' DeleteSection saves at once, so the file on disk has lost the section before any
                ' item is written. The first successful write recreates it.
                Return False
            End If
        End If

        ' saving each item
        While configEnum.MoveNext
            ' Each item's KeyId goes in as text, so -1 writes every key of that name and other ids
            ' address one key. The section argument is used, not the item's own section. Values
            ' must not be Nothing, because ToString is called on them directly.
            If writeConfigValue(section, configEnum.Key, configEnum.KeyId.ToString, "", configEnum.Value.ToString, False) = False Then
                ' A failure returns before the save, leaving earlier items only in memory.
                Return False
            End If
        End While

        ' saving file
        m_Document.Save(m_FilePath)

        Return True

    End Function

    ''' <summary>
    ''' Deletes given attribute from given section.
    ''' </summary>
    ''' <param name="section">Section of the attribute.</param>
    ''' <param name="attribute">Attribute name to delete.</param>
    ''' <returns>Boolean value with operation result.</returns>
    Public Overloads Function DeleteSectionAttribute(ByVal section As String, ByVal attribute As String) As Boolean
        ' delete value
        Return deleteConfigValue(section, "", "-1", attribute, True)
    End Function

    ''' <summary>
    ''' Deletes given attribute from given key.
    ''' </summary>
    ''' <param name="section">Section of the key.</param>
    ''' <param name="key">Key of the attribute.</param>
    ''' <param name="attribute">Attribute name to delete.</param>
    ''' <returns>Boolean value with operation result.</returns>
    Public Overloads Function DeleteKeyAttribute(ByVal section As String, ByVal key As String, ByVal attribute As String) As Boolean
        ' delete value
        Return deleteConfigValue(section, key, "-1", attribute, True)
    End Function

    ''' <summary>
    ''' Deletes given attribute from given key.
    ''' </summary>
    ''' <param name="section">Section of the key.</param>
    ''' <param name="key">Key of the attribute.</param>
    ''' <param name="keyId">Key ID of the attribute.</param>
    ''' <param name="attribute">Attribute name to delete.</param>
    ''' <returns>Boolean value with operation result.</returns>
    Public Overloads Function DeleteKeyAttribute(ByVal section As String, ByVal key As String, ByVal keyId As Integer, ByVal attribute As String) As Boolean
        ' delete value
        Return deleteConfigValue(section, key, CType(keyId, String), attribute, True)
    End Function

#End Region ' end specific methods

#End Region ' end public methods
End Class
