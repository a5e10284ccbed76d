' Turns one XML layout element into a LayoutItem tree by recursion. ParseNode chooses an item type
' from the lower-cased element name, reads that element's attributes into locals with defaults,
' validates them (throwing System.Exception on bad input) and builds the item. Once the item
' exists, each child element except sfunc and div is parsed by the same function and appended
' through an ItemCollection cast, so the tree is built depth first in document order. Content
' elements resolve a named layout through FindSource instead of building a new item and may return
' a shared instance. Image and table elements call HasTableAttributes to choose which attribute
' set applies.
Imports System.Xml

Partial Module LayoutParser
#Region "Layout creation"

    ''' <summary>
    ''' Returns Nothing for div, unrecognised names and tables without table attributes; every other
    ''' recognised name either yields an item or throws. Attribute names are matched
    ''' case-insensitively, and because each loop scans every attribute, the last duplicate wins.
    ''' Numeric attributes are assigned straight to Int64, so text that does not convert raises a
    ''' conversion exception before any validation below runs.
    ''' </summary>
    Private Function ParseNode(ByVal node As XmlNode) As LayoutItem
        'Return Nothing if space, comment or whatnot
        Dim item As LayoutItem = Nothing
        Log.Info(StringTable.dbz(-1496972559))
        Log.Info(node.Name)
        Select Case node.Name.ToLower
            Case "margins" : item = New SeparatorItem()
            Case "headers"
                Dim primaryHeight As Int64 = 0
                Dim secondaryHeight As Int64 = 0
                Dim primaryTokens As String = String.Empty
                For i As Integer = 0 To node.Attributes.Count - 1
                    ' The id attribute supplies primaryHeight; when id is absent, primaryHeight
                    ' stays 0 and the check below rejects it.
                    If node.Attributes(i).Name.ToLower = "id" Then primaryHeight = node.Attributes(i).Value
                    If node.Attributes(i).Name.ToLower = "secondaryheight" Then secondaryHeight = node.Attributes(i).Value
                    If node.Attributes(i).Name.ToLower = "primarytokens" Then primaryTokens = node.Attributes(i).Value.Trim
                Next
                If primaryHeight = 0 Then Throw New System.Exception("Invalid layout: header primary height must be greater than 0")
                If secondaryHeight = 0 Then Throw New System.Exception("Invalid layout: header secondary height must be greater than 0")
                If primaryTokens = String.Empty Then Throw New System.Exception("Invalid layout: primary tokens not be empty in header")
                ' At least two child nodes are required here; they are parsed and added to the
                ' grid by the child loop after the Select.
                If node.ChildNodes.Count < 2 Then Throw New System.Exception("invalid layout: there must sblocks in headers")
                Dim columns As New List(Of GridItem.GridColumn)
                ' Columns are separated by space-slash-space with binary comparison, so "A / B /
                ' C" gives three tokens while "A/B" stays one. Each trimmed token becomes one
                ' GridColumn, kept in the same order.
                Dim tokens As String() = Split(primaryTokens, " / ", , CompareMethod.Binary)
                For i As Integer = 0 To tokens.Length - 1
                    tokens(i) = tokens(i).Trim
                    columns.Add(GridItem.GridColumn.Parse(tokens(i)))
                Next
                item = New GridItem(primaryHeight, secondaryHeight, columns)
            Case "footers"
                Dim footerHeight As Int64 = 0
                For i As Integer = 0 To node.Attributes.Count - 1
                    If node.Attributes(i).Name.ToLower = "id" Then footerHeight = node.Attributes(i).Value
                Next
                If footerHeight = 0 Then Throw New System.Exception("Invalid layout: image id must be greater than 0")
                If node.ChildNodes.Count < 2 Then Throw New System.Exception("invalid layout: there must mblocks in footer")
                ' Footers carry only the id, passed with an empty string; their two or more
                ' children are appended by the loop at the end.
                item = New TextItem(footerHeight, String.Empty)
            Case "image"
                ' HasTableAttributes decides which attribute set the image node is read with. In this branch,
                ' unrecognised values leave the defaults declared below.
                If Not HasTableAttributes(node) Then
                    Dim itemId As Int64 = 0
                    ' These defaults apply when an attribute is absent or holds an unlisted value;
                    ' maxLines of -1 marks "not given".
                    Dim itemMode As LoadMode = LoadMode.Async, itemAlign As Alignment = Alignment.Left, itemSplit As SplitMode = SplitMode.NoSplit, itemDirection As Direction = Direction.PQ, itemValue As ValueMode = ValueMode.Normal, itemLines As Int64 = 1, itemMaxLines As Int64 = -1, itemAnchor As Placement = Placement.Ptop
                    Dim itemSize As SizeMode = SizeMode.Normal
                    For i As Integer = 0 To node.Attributes.Count - 1
                        If node.Attributes(i).Name.ToLower = "id" Then itemId = node.Attributes(i).Value
                        If node.Attributes(i).Name.ToLower = "mode" Then
                            If node.Attributes(i).Value.ToLower.Trim = "async" Then itemMode = LoadMode.Async
                            If node.Attributes(i).Value.ToLower.Trim = "sync" Then itemMode = LoadMode.Sync
                        End If
                        If node.Attributes(i).Name.ToLower = "align" Then
                            If node.Attributes(i).Value.ToLower.Trim = "left" Then itemAlign = Alignment.Left
                            If node.Attributes(i).Value.ToLower.Trim = "right" Then itemAlign = Alignment.Right
                        End If
                        If node.Attributes(i).Name.ToLower = "split" Then
                            If node.Attributes(i).Value.ToLower.Trim = "no" Then itemSplit = SplitMode.NoSplit
                            If node.Attributes(i).Value.ToLower.Trim = "split" Then itemSplit = SplitMode.Split
                        End If
                        If node.Attributes(i).Name.ToLower = "synctograph" Then
                            If node.Attributes(i).Value.ToLower.Trim = "pq" Then itemDirection = Direction.PQ
                            If node.Attributes(i).Value.ToLower.Trim = "qp" Then itemDirection = Direction.QP
                            If node.Attributes(i).Value.ToLower.Trim = "xx" Then itemDirection = Direction.XX
                        End If
                        If node.Attributes(i).Name.ToLower = "leavespace" Then
                            ' An empty or all-space leavespace selects Normal, the same result as
                            ' omitting the attribute.
                            If node.Attributes(i).Value.ToLower.Trim = "" Then itemValue = ValueMode.Normal
                            If node.Attributes(i).Value.ToLower.Trim = "promise" Then itemValue = ValueMode.Promise
                        End If
                        If node.Attributes(i).Name.ToLower = "anchor" Then
                            If node.Attributes(i).Value.ToLower.Trim = "false" Then itemAnchor = Placement.Ptop
                            If node.Attributes(i).Value.ToLower.Trim = "paraqueue" Then itemAnchor = Placement.Pbottom
                        End If
                        If node.Attributes(i).Name.ToLower = "grouptogether" Then
                            If node.Attributes(i).Value.ToLower.Trim = "true" Then itemSize = SizeMode.Wide
                            If node.Attributes(i).Value.ToLower.Trim = "false" Then itemSize = SizeMode.Normal
                        End If
                        ' linesinsync and maxlines are taken as numbers without trimming or range
                        ' checks here.
                        If node.Attributes(i).Name.ToLower = "linesinsync" Then itemLines = node.Attributes(i).Value
                        If node.Attributes(i).Name.ToLower = "maxlines" Then itemMaxLines = node.Attributes(i).Value
                    Next
                    If itemId = 0 Then Throw New System.Exception("Invalid layout: image id must be greater than 0")
                    If node.ChildNodes.Count < 4 Then Throw New System.Exception("invalid layout: there must nblocks in non-tables")
                    ' A missing or negative maxlines falls back to the lines count:
                    ' linesinsync="3" with no maxlines gives 3 lines and 3 max lines.
                    If itemMaxLines < 0 Then itemMaxLines = itemLines
                    item = New ContainerItem(itemId, itemAlign, itemSize, itemMode, itemSplit, itemAnchor, itemDirection, itemValue, itemLines, itemMaxLines, String.Empty)
                Else
                    Dim itemId As Int64 = 0
                    ' In this attribute set, align and syncwithtable hold child indexes, not
                    ' words.
                    Dim graphIndex As Int64 = 0, tableIndex As Int64 = 0, linesInSync As Int64 = 1, maxLines As Int64 = -1, groupTogether As Boolean = False
                    Dim itemMode As LoadMode = LoadMode.Async, itemAnchor As Placement = Placement.Ptop
                    For i As Integer = 0 To node.Attributes.Count - 1
                        If node.Attributes(i).Name.ToLower = "id" Then itemId = node.Attributes(i).Value
                        If node.Attributes(i).Name.ToLower = "mode" Then
                            If node.Attributes(i).Value.ToLower.Trim = "async" Then itemMode = LoadMode.Async
                            If node.Attributes(i).Value.ToLower.Trim = "sync" Then itemMode = LoadMode.Sync
                        End If
                        If node.Attributes(i).Name.ToLower = "align" Then graphIndex = node.Attributes(i).Value
                        If node.Attributes(i).Name.ToLower = "syncwithtable" Then tableIndex = node.Attributes(i).Value
                        If node.Attributes(i).Name.ToLower = "linesinsync" Then linesInSync = node.Attributes(i).Value
                        If node.Attributes(i).Name.ToLower = "maxlines" Then maxLines = node.Attributes(i).Value
                        ' Unlike the other values, grouptogether is compared without lower-casing,
                        ' so only exactly "true" sets it.
                        If node.Attributes(i).Name.ToLower = "grouptogether" Then groupTogether = node.Attributes(i).Value = "true"
                        If node.Attributes(i).Name.ToLower = "pq" Then
                            ' Any pq value other than "false" in any letter case, including an
                            ' empty one, anchors at Pbottom; the value is not trimmed.
                            If Not node.Attributes(i).Value.ToLower = "false" Then itemAnchor = Placement.Pbottom
                        End If
                    Next
                    If itemId = 0 Then Throw New System.Exception("Invalid layout: image id must be greater than 0")
                    ' Both indexes must lie between 0 and ChildNodes.Count - 1. With four
                    ' children, align="3" passes and align="4" throws. These checks run before the
                    ' child-count check below.
                    If graphIndex < 0 Then Throw New System.Exception("Invalid sync to graph index")
                    If graphIndex >= node.ChildNodes.Count Then Throw New System.Exception("Invalid sync to graph index")
                    If tableIndex < 0 Then Throw New System.Exception("Invalid sync to graph index")
                    If tableIndex >= node.ChildNodes.Count Then Throw New System.Exception("Invalid sync to graph index")
                    If maxLines < 0 Then maxLines = linesInSync
                    If node.ChildNodes.Count < 4 Then Throw New System.Exception("invalid layout: there must nblocks in non-tables")
                    Dim itemAlign As Alignment = Alignment.Left
                    ' Right alignment is chosen only for the pair align=0, syncwithtable=1; the
                    ' reversed pair and every other pair stay Left. This attribute set always
                    ' passes Split, PQ and Normal.
                    If graphIndex = 0 And tableIndex = 1 Then itemAlign = Alignment.Right
                    Dim itemSize As SizeMode = SizeMode.Normal
                    If groupTogether Then itemSize = SizeMode.Wide
                    item = New ContainerItem(itemId, itemAlign, itemSize, itemMode, SplitMode.Split, itemAnchor, Direction.PQ, ValueMode.Normal, linesInSync, maxLines, String.Empty)
                End If
            Case "table"
                ' Only the table attribute set builds an ImageItem; otherwise item stays Nothing.
                If HasTableAttributes(node) Then
                    Dim imageId As Int64 = 0
                    Dim graphIndex As Int64 = 0, tableIndex As Int64 = 0, linesInSync As Int64 = 1, maxLines As Int64 = -1
                    Dim imageMode As LoadMode = LoadMode.Async
                    For i As Integer = 0 To node.Attributes.Count - 1
                        If node.Attributes(i).Name.ToLower = "id" Then imageId = node.Attributes(i).Value
                        If node.Attributes(i).Name.ToLower = "mode" Then
                            If node.Attributes(i).Value.ToLower.Trim = "async" Then imageMode = LoadMode.Async
                            If node.Attributes(i).Value.ToLower.Trim = "sync" Then imageMode = LoadMode.Sync
                        End If
                        If node.Attributes(i).Name.ToLower = "align" Then graphIndex = node.Attributes(i).Value
                        If node.Attributes(i).Name.ToLower = "syncwithtable" Then tableIndex = node.Attributes(i).Value
                        If node.Attributes(i).Name.ToLower = "linesinsync" Then linesInSync = node.Attributes(i).Value
                        If node.Attributes(i).Name.ToLower = "maxlines" Then maxLines = node.Attributes(i).Value
                        If node.Attributes(i).Name.ToLower = "grouptogether" Then
                            If node.Attributes(i).Value = "true" Then 'do nothing at the moment
                            End If
                        End If
                        If node.Attributes(i).Name.ToLower = "pq" Then
                            If node.Attributes(i).Value.ToLower <> "false" Then
                            End If
                        End If
                    Next
                    If imageId = 0 Then Throw New System.Exception("Invalid layout: image id must be greater than 0")
                    ' Inside this case the name test always holds, so the check amounts to
                    ' requiring at least three child nodes.
                    If node.ChildNodes.Count < 3 And node.Name.ToLower = "table" Then Throw New System.Exception("invalid layou: there must tsections in tables")
                    If graphIndex < 0 Then Throw New System.Exception("Invalid sync to graph index")
                    If graphIndex >= node.ChildNodes.Count Then Throw New System.Exception("Invalid sync to graph index")
                    If tableIndex < 0 Then Throw New System.Exception("Invalid sync to graph index")
                    If tableIndex >= node.ChildNodes.Count Then Throw New System.Exception("Invalid sync to graph index")
                    If maxLines < 0 Then maxLines = linesInSync
                    ' The two validated indexes are stored on the ImageItem as given, together
                    ' with the lines values after the maxLines fallback.
                    item = New ImageItem(imageId, graphIndex, tableIndex, imageMode, linesInSync, maxLines, String.Empty)
                End If
            Case "tsection"
                Dim sectionHeight As Int64 = 0
                Dim style As ButtonStyle = ButtonStyle.Undefined, paraCount As Int64 = 0
                For i As Integer = 0 To node.Attributes.Count - 1
                    ' The id attribute supplies the section height.
                    If node.Attributes(i).Name.ToLower = "id" Then sectionHeight = node.Attributes(i).Value
                    If node.Attributes(i).Name.ToLower = "paracount" Then paraCount = node.Attributes(i).Value
                    If node.Attributes(i).Name.ToLower = "mode" Then
                        ' Mode values are lower-cased but not trimmed; any unlisted value leaves
                        ' Undefined, which the check below rejects.
                        Select Case node.Attributes(i).Value.ToLower
                            Case "near" : style = ButtonStyle.Near
                            Case "promise" : style = ButtonStyle.Promise
                        End Select
                    End If
                Next
                If sectionHeight = 0 Then Throw New System.Exception("Invalid layout: tsection 'height' must be set to a number greater than 0")
                If node.ChildNodes.Count < 3 Then Throw New System.Exception("Invalid layout: There should be 3 sblocks in a tsection")
                If style = ButtonStyle.Undefined Then Throw New System.Exception("Invalid layout: tsection paraheight must be defined and cannot be left undefined")
                ' A paracount is demanded only for promise; near accepts an absent paracount,
                ' which stays 0.
                If style = ButtonStyle.Promise And paraCount = 0 Then Throw New System.Exception("Invalid layout: tsection paracount must be defined greater than 0 if the sections height is 'promise' only")
                item = New ButtonItem(sectionHeight, style, paraCount)

            Case "content"
                Dim layoutName As String = String.Empty, width As Int64 = 0, distance As Int64 = 0, height As Int64 = 0
                Dim position As String = String.Empty
                For i As Integer = 0 To node.Attributes.Count - 1
                    If node.Attributes(i).Name.ToLower = "layout" Then layoutName = node.Attributes(i).Value
                    If node.Attributes(i).Name.ToLower = "width" Then width = node.Attributes(i).Value
                    If node.Attributes(i).Name.ToLower = "distance" Then distance = node.Attributes(i).Value
                    If node.Attributes(i).Name.ToLower = "height" Then height = node.Attributes(i).Value
                    ' Comma-space pairs are removed before the comparison with found.Key(), so "1,
                    ' 2" becomes "12". An absent position skips the key check.
                    If node.Attributes(i).Name.ToLower = "position" Then position = node.Attributes(i).Value.Replace(", ", String.Empty).Trim
                Next
                Dim found As LayoutItem = FindSource(layoutName)
                If found Is Nothing Then
                    ' The failure is written to DiagnosticLog before the exception, so the missing
                    ' name is recorded even if a caller catches the exception.
                    DiagnosticLog.Write("234", layoutName, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    Throw New System.Exception("cannot identify layout " & layoutName)
                End If
                If Not position = String.Empty AndAlso Not (found.Key() = position) Then
                    DiagnosticLog.Write("238", found.Name(), layoutName, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    Log.Info("238", found.Name(), layoutName, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    Throw New System.Exception("Error: depth " & layoutName)
                End If
                ' A zero or absent height is taken from the found item's SectorCount.
                If height = 0 Then
                    height = found.SectorCount
                End If
                ' EmptyItem is compared by reference. When distance is zero and the item is not
                ' EmptyItem, it is wrapped in a new LinkItem. Otherwise the looked-up instance is
                ' returned directly and its Distance is overwritten, so every other place that holds
                ' that instance sees the new distance.
                If distance = 0 AndAlso Not found Is EmptyItem Then
                    item = New LinkItem(width, height, found, String.Empty, String.Empty)
                Else
                    item = found
                    found.Distance = distance
                End If
            Case "bsections"
                ' -1 marks an absent paracount, so the check below rejects it along with zero.
                Dim paraCount As Integer = -1
                Dim kind As ItemKind = ItemKind.None
                For n = 0 To node.Attributes.Count - 1
                    If node.Attributes(n).Name.ToLower = "paracount" Then paraCount = node.Attributes(n).Value
                    If node.Attributes(n).Name.ToLower = "paraheight" Then
                        Select Case node.Attributes(n).Value.ToLower
                            Case "lgs" : kind = ItemKind.lgs
                            Case "plr" : kind = ItemKind.plr
                            Case "portion" : kind = ItemKind.portion
                            ' The word "align" maps to ItemKind.height.
                            Case "align" : kind = ItemKind.height
                            Case "lines" : kind = ItemKind.lines
                            Case "recursive" : kind = ItemKind.recursive
                        End Select
                    End If
                Next
                ' Both a paracount of at least 1 and a recognised paraheight are required,
                ' although the message names only paracount.
                If paraCount < 1 Or kind = ItemKind.None Then Throw New System.Exception("paracount not specified for bsection")
                item = New ListItem(paraCount, kind, StringTable.dbz(-1496881781))
                ' sfunc children are consumed here, and each adds one function for every sblock
                ' position; the generic child loop below skips them.
                For Each funcNode As XmlNode In node.ChildNodes
                    If funcNode.Name.ToLower = "sfunc" Then
                        Dim tokenName As String = String.Empty, args As String = String.Empty, lineUnique As Int64 = 1
                        For n = 0 To funcNode.Attributes.Count - 1
                            Select Case funcNode.Attributes(n).Name.ToLower
                                Case "tokenname" : tokenName = funcNode.Attributes(n).Value
                                Case "args" : args = funcNode.Attributes(n).Value
                                Case "lineunique" : lineUnique = funcNode.Attributes(n).Value
                            End Select
                        Next
                        ' args is split on comma-space and must give exactly paraCount values, so
                        ' paracount="3" needs args such as "a, b, c".
                        Dim argValues() As String = Split(args, ", "), temp As Integer = 0
                        If argValues.Length <> paraCount Then Throw New System.Exception("sfunc params must be exact to sblocks specified in bsections skipped")
                        For n = 0 To paraCount - 1
                            temp = 0
                            ' The value "ignore" in any letter case stores -1. Any other value is
                            ' prefixed with a string-table entry and converted with CInt, which
                            ' throws if the result is not numeric. The token name is prefixed the
                            ' same way and converted with CLng.
                            If argValues(n).ToLower = "ignore" Then temp = -1 Else temp = CInt(StringTable.dbz(-1496902349) & argValues(n))
                            ' AddFunction is called once per position n with the same token id and
                            ' lineUnique each time, so one sfunc adds paraCount entries.
                            CType(item, ListItem).AddFunction(CLng(StringTable.dbz(-1496902349) & tokenName), n, temp, CInt(lineUnique))
                        Next
                    End If
                Next
            ' A div yields no item, and as a child it is skipped by the loop below, so divs never
            ' reach the item tree.
            Case "div"
                Return Nothing
            Case Else
                Return Nothing
        End Select

        ' A table node for which HasTableAttributes returns False leaves item as Nothing, so it ends here: no
        ' item is built and its children are never visited.
        If item Is Nothing Then Return Nothing
        ' Children are parsed only after the parent item exists, so parent validation failures
        ' stop the parse before any child is read.
        If node.ChildNodes Is Nothing Then Return item
        For Each child As XmlNode In node.ChildNodes
            ' Any other child that yields Nothing throws: an unrecognised element, a text or
            ' comment node, or a table without table attributes. Whitespace kept as nodes would
            ' throw too.
            If child.Name.ToLower <> "sfunc" AndAlso child.Name.ToLower <> "div" Then
                Dim childItem As LayoutItem = ParseNode(child)
                If childItem Is Nothing Then Throw New System.Exception(StringTable.dbz(-1496969407))
                ' The cast requires the parent to be an ItemCollection, so a parent of another
                ' type with parsed children makes the cast throw. When a content element returned
                ' the shared found instance, its children are added to that shared item.
                CType(item, ItemCollection).AddItem(childItem)
            End If
        Next
        Return item
    End Function
#End Region
End Module
