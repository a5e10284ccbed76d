Imports System.Xml

Partial Module LayoutParser

    ''' <summary>The item of a content node that names no layout.</summary>
    Friend EmptyItem As LayoutItem = New LayoutItem()

    ''' <summary>Loads a layout file and builds its item tree from the root element.</summary>
    Friend Function LoadLayout(ByVal fileName As String) As LayoutItem
        ' The XmlDocument is loaded whole before any parsing starts, so a file that cannot be read
        ' or is not well-formed XML throws here and no tree is built.
        Dim document As New XmlDocument()
        document.Load(fileName)
        Dim item As LayoutItem = ParseNode(document.DocumentElement)
        ' The label is only the file name without its folder, so "layouts/disk.xml" becomes
        ' "disk.xml". No label is set when ParseNode returns Nothing, and that Nothing is passed
        ' back to the caller as it is.
        If item IsNot Nothing Then item.SetLabel(IO.Path.GetFileName(fileName))
        Return item
    End Function

    ''' <summary>True when an image or table node carries the table attribute set (syncwithtable, pq).</summary>
    Private Function HasTableAttributes(ByVal node As XmlNode) As Boolean
        For Each attribute As XmlAttribute In node.Attributes
            ' Attribute names are lowered before the comparison, so "SyncWithTable" and "PQ" also
            ' count. The loop stops at the first of the two that it finds.
            If attribute.Name.ToLower = "syncwithtable" OrElse attribute.Name.ToLower = "pq" Then Return True
        Next
        Return False
    End Function

    ''' <summary>The source of that name, EmptyItem for no name, Nothing when none matches.</summary>
    Private Function FindSource(ByVal layoutName As String) As LayoutItem
        ' An empty name gives the shared EmptyItem rather than Nothing, so callers can tell a node
        ' that names no layout from a name that matches no source.
        If layoutName = String.Empty Then Return EmptyItem
        ' Sources are searched in list order with an ordinal, case-insensitive comparison, so when
        ' two sources share a name the earlier one is returned.
        For Each source As LayoutItem In SourceList.Items
            If String.Equals(source.Name(), layoutName, StringComparison.OrdinalIgnoreCase) Then Return source
        Next
        Return Nothing
    End Function

    Friend Enum LoadMode
        Async
        Sync
    End Enum

    Friend Enum Alignment
        Left
        Right
    End Enum

    Friend Enum SplitMode
        NoSplit
        Split
    End Enum

    Friend Enum Direction
        PQ
        QP
        XX
    End Enum

    Friend Enum ValueMode
        Normal
        Promise
    End Enum

    Friend Enum Placement
        Ptop
        Pbottom
    End Enum

    Friend Enum SizeMode
        Normal
        Wide
    End Enum

    Friend Enum ButtonStyle
        Undefined
        Near
        Promise
    End Enum

    Friend Enum ItemKind
        None
        lgs
        plr
        portion
        height
        lines
        recursive
    End Enum

    ''' <summary>Children read one after another, as one run of bytes.</summary>
    Friend Class ItemCollection
        Inherits LayoutItem
        ''' <summary>
        ''' The order of this list is the byte order of the collection: each child's bytes follow
        ''' those of the child before it.
        ''' </summary>
        Friend Items As New List(Of LayoutItem)

        Friend Sub AddItem(ByVal child As LayoutItem)
            Items.Add(child)
        End Sub

        Friend Overrides ReadOnly Property Capacity As Long
            Get
                ' The total is summed again on every read, so children added later are counted at
                ' once. For example, children of 1024 and 512 bytes give 1536.
                Dim total As Long = 0
                For Each child As LayoutItem In Items
                    total += child.Capacity
                Next
                Return total
            End Get
        End Property

        ''' <summary>
        ''' A read is served by one child only. The position is reduced by each skipped child's
        ''' capacity until it falls inside a child. With children of 1024 and 512 bytes, position
        ''' 1100 reads the second child at 76. A read that reaches a child boundary returns fewer
        ''' bytes than asked for, and callers such as ReadRange loop for the rest. A position past
        ''' the end returns 0.
        ''' </summary>
        Friend Overrides Function ReadAt(ByVal position As Long, ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
            For Each child As LayoutItem In Items
                If position < child.Capacity Then
                    ' The count is clipped to what is left in this child, which also keeps the
                    ' CInt within Integer range.
                    Return child.ReadAt(position, buffer, offset, CInt(Math.Min(count, child.Capacity - position)))
                End If
                position -= child.Capacity
            Next
            Return 0
        End Function
    End Class

    ''' <summary>A range of its parent: count sectors from sector start.</summary>
    Friend Class LinkItem
        Inherits LayoutItem
        Implements IComparable(Of LinkItem)
        Private ReadOnly _start As Long
        Private ReadOnly _parent As LayoutItem

        Friend Sub New(ByVal start As Long, ByVal length As Long, ByVal parent As LayoutItem, ByVal name As String, ByVal label As String)
            _start = start
            _parent = parent
            ' The length is stored in bytes, so Capacity and the bounds checks in ReadAt work in
            ' bytes while the start stays in sectors.
            _length = length * 512
            _name = If(name = String.Empty, String.Concat(parent.Name(), "@", start), name)
            _label = label
            _key = String.Concat(parent.Key(), "/", start, "+", length)
        End Sub

        Friend Function FirstSector() As Long
            Return _start
        End Function

        Friend Overrides Function ReadAt(ByVal position As Long, ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
            ' Reading at or past the end of the range returns 0, which ends the loops of ReadRange
            ' and WriteLayout.
            If position >= _length Then Return 0
            ' The position is moved into the parent's byte space, and the count is clipped so the
            ' read never runs past the range. With start 2048, position 10 reads the parent at
            ' 1048586.
            Return _parent.ReadAt(_start * 512 + position, buffer, offset, CInt(Math.Min(count, _length - position)))
        End Function

        Friend Function CompareTo(ByVal other As LinkItem) As Integer Implements IComparable(Of LinkItem).CompareTo
            ' Ranges sort by first sector and then by byte length. Two ranges with the same start
            ' and length compare as equal.
            If _start <> other._start Then Return _start.CompareTo(other._start)
            Return _length.CompareTo(other._length)
        End Function
    End Class

    Friend Class SeparatorItem
        Inherits ItemCollection
    End Class

    Friend Class GraphItem
        Inherits ItemCollection
        ''' <summary>
        ''' GraphIndex is a plain field, so it stays writable after construction, unlike the
        ''' ReadOnly fields of the subclasses.
        ''' </summary>
        Friend GraphIndex As Long
    End Class

    Friend Class ImageItem
        Inherits GraphItem
        Friend ReadOnly Id, TableIndex, LinesInSync, MaxLines As Long
        Friend ReadOnly Mode As LoadMode
        Friend ReadOnly Text As String

        Friend Sub New(ByVal id As Long, ByVal graphIndex As Long, ByVal tableIndex As Long, ByVal mode As LoadMode, ByVal linesInSync As Long, ByVal maxLines As Long, ByVal text As String)
            Me.Id = id
            Me.GraphIndex = graphIndex
            Me.TableIndex = tableIndex
            Me.Mode = mode
            Me.LinesInSync = linesInSync
            Me.MaxLines = maxLines
            Me.Text = text
        End Sub
    End Class

    Friend Class GridItem
        Inherits ItemCollection
        ''' <summary>
        ''' The two heights are stored as they are given, with no check on their values.
        ''' </summary>
        Friend ReadOnly PrimaryHeight, SecondaryHeight As Long
        Friend ReadOnly Columns As List(Of GridColumn)

        Friend Sub New(ByVal primaryHeight As Long, ByVal secondaryHeight As Long, ByVal columns As List(Of GridColumn))
            Me.PrimaryHeight = primaryHeight
            Me.SecondaryHeight = secondaryHeight
            Me.Columns = columns
        End Sub

        Friend Class GridColumn
            Friend Token As String

            Friend Shared Function Parse(ByVal token As String) As GridColumn
                ' The token is kept whole; no part of it is parsed.
                Return New GridColumn With {.Token = token}
            End Function
        End Class
    End Class

    Friend Class TextItem
        Inherits ItemCollection
        Friend ReadOnly Height As Long
        Friend ReadOnly Text As String

        Friend Sub New(ByVal height As Long, ByVal text As String)
            Me.Height = height
            Me.Text = text
        End Sub
    End Class

    Friend Class ContainerItem
        Inherits ItemCollection
        Friend ReadOnly Id, Lines, MaxLines As Long
        Friend ReadOnly Align As Alignment
        Friend ReadOnly Size As SizeMode
        Friend ReadOnly Mode As LoadMode
        Friend ReadOnly SplitAs As SplitMode
        Friend ReadOnly Anchor As Placement
        Friend ReadOnly Way As Direction
        Friend ReadOnly Value As ValueMode
        Friend ReadOnly Text As String

        Friend Sub New(ByVal id As Long, ByVal align As Alignment, ByVal size As SizeMode, ByVal mode As LoadMode, ByVal splitAs As SplitMode, ByVal anchor As Placement, ByVal way As Direction, ByVal value As ValueMode, ByVal lines As Long, ByVal maxLines As Long, ByVal text As String)
            Me.Id = id
            Me.Align = align
            Me.Size = size
            Me.Mode = mode
            Me.SplitAs = splitAs
            Me.Anchor = anchor
            Me.Way = way
            Me.Value = value
            Me.Lines = lines
            Me.MaxLines = maxLines
            Me.Text = text
        End Sub
    End Class

    Friend Class ButtonItem
        Inherits ItemCollection
        Friend ReadOnly Height, ParaCount As Long
        Friend ReadOnly Style As ButtonStyle

        Friend Sub New(ByVal height As Long, ByVal style As ButtonStyle, ByVal paraCount As Long)
            Me.Height = height
            Me.Style = style
            Me.ParaCount = paraCount
        End Sub
    End Class

    Friend Class ListItem
        Inherits ItemCollection
        Friend ReadOnly ParaCount As Integer
        Friend ReadOnly Kind As ItemKind
        Friend ReadOnly Text As String
        ''' <summary>One entry per sfunc column: token, column, argument, line-unique.</summary>
        Friend ReadOnly Functions As New List(Of Long())

        Friend Sub New(ByVal paraCount As Integer, ByVal kind As ItemKind, ByVal text As String)
            Me.ParaCount = paraCount
            Me.Kind = kind
            Me.Text = text
        End Sub

        Friend Sub AddFunction(ByVal token As Long, ByVal column As Integer, ByVal arg As Integer, ByVal lineUnique As Integer)
            ' Each entry is a four-element Long array in the order token, column, argument,
            ' line-unique. The three Integer arguments are widened to Long to fit it.
            Functions.Add(New Long() {token, column, arg, lineUnique})
        End Sub
    End Class

End Module
