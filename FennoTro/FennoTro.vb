''' <summary>
''' Strongly typed collections over CollectionBase that hold a dictionary's words with their
''' alternate spellings, definitions, examples, sounds, grammar tags, roots and numeric IDs. Each
''' collection wraps the base InnerList with an Add method and a default indexer. Items come back in
''' the order they were added, and an index outside 0 to Count - 1 raises the list's out-of-range
''' exception. Small holder classes pair one Word string with one child collection, and a matching
''' plural collection gathers those holders. Dictionary builds WordDictionary entries in one of two
''' ways: it either copies the sound, grammar and root items into new collections or reuses the
''' collections of an existing entry.
''' </summary>
Public Class Words
    Inherits System.Collections.CollectionBase
    Public Sub Add(ByVal pWord As String)
        Me.InnerList.Add(pWord)
    End Sub
    Default Public ReadOnly Property Word(ByVal pIndex As Integer) As String
        Get
            Return Me.InnerList.Item(pIndex)
        End Get
    End Property
End Class

''' <summary>
''' Holds the alternate spellings for one word and serves as the child list of WA.
''' </summary>
Public Class AltSpell
    Inherits System.Collections.CollectionBase
    Default Public ReadOnly Property Item(ByVal ind As Integer) As String
        Get
            Return InnerList(ind)
        End Get
    End Property
    Public Sub Add(ByVal value As String)
        InnerList.Add(value)
    End Sub
End Class
Public Class WA
    Private vword As String
    ''' <summary>
    ''' A new AltSpell is created with each WA, so the list starts empty rather than Nothing, but
    ''' any caller can replace this public field.
    ''' </summary>
    Public AltSpell As New AltSpell
    Property Word() As String
        Get
            Return vword
        End Get
        Set(ByVal Value As String)
            vword = Value
        End Set
    End Property
End Class
''' <summary>
''' Add accepts only WA, so the cast in the indexer holds for every item added through this class.
''' </summary>
Public Class WordAltSpell
    Inherits System.Collections.CollectionBase
    Public Sub Add(ByVal value As WA)
        Me.InnerList.Add(value)
    End Sub
    Default Public ReadOnly Property Word(ByVal Index As Integer) As WA
        Get
            Return CType(Me.InnerList.Item(Index), WA)
        End Get
    End Property
End Class
Public Class Def
    Inherits System.Collections.CollectionBase
    Default Public ReadOnly Property definition(ByVal ind As Integer) As String
        Get
            Return InnerList(ind)
        End Get
    End Property
    Public Sub Add(ByVal value As String)
        InnerList.Add(value)
    End Sub
End Class
Public Class WD
    Private vword As String
    ''' <summary>
    ''' A new Def is created with each WD, so callers can add definitions at once without creating
    ''' the list first.
    ''' </summary>
    Public Definition As New Def
    Property Word() As String
        Get
            Return vword
        End Get
        Set(ByVal Value As String)
            vword = Value
        End Set
    End Property
End Class
''' <summary>
''' Add takes only WD, so the CType in Item succeeds for items added through this class.
''' </summary>
Public Class WordDefinition
    Inherits System.Collections.CollectionBase
    Public Sub Add(ByVal value As WD)
        Me.InnerList.Add(value)
    End Sub
    Default Public ReadOnly Property Item(ByVal Index As Integer) As WD
        Get
            Return CType(Me.InnerList.Item(Index), WD)
        End Get
    End Property
End Class
Public Class Ex
    Inherits System.Collections.CollectionBase
    Default Public ReadOnly Property Example(ByVal ind As Integer) As String
        Get
            Return InnerList(ind)
        End Get
    End Property
    Public Sub Add(ByVal value As String)
        InnerList.Add(value)
    End Sub
End Class
Public Class WE
    Private vword As String
    ''' <summary>
    ''' A new Ex is created with each WE, so the example list is ready for Add as soon as the holder
    ''' exists.
    ''' </summary>
    Public Example As New Ex
    Property Word() As String
        Get
            Return vword
        End Get
        Set(ByVal Value As String)
            vword = Value
        End Set
    End Property
End Class
Public Class WordExample
    Inherits System.Collections.CollectionBase
    Public Sub Add(ByVal value As WE)
        Me.InnerList.Add(value)
    End Sub
    Default Public ReadOnly Property Word(ByVal Index As Integer) As WE
        Get
            Return CType(Me.InnerList.Item(Index), WE)
        End Get
    End Property
End Class
Public Class Dictionary
    Inherits System.Collections.CollectionBase
    Public AddDictionary As New WordDictionary

    ''' <summary>
    ''' Copies each sound string, grammar string and root pair into new collections before storing
    ''' them. Later changes to the caller's Sound, gtype or root lists therefore do not reach the
    ''' stored entry. For example, with two sounds in Sound, Objs ends up holding the same two
    ''' strings in the same order.
    ''' </summary>
    Public Sub Add(ByVal word As String, ByVal AltSpell As String, ByVal Sound As Sounds, ByVal gtype As Grammars, ByVal root As Roots, ByVal def As String, ByVal example As String)

        Dim D As Integer
        Dim G As Integer
        Dim J As Integer

        Dim Objwd As New WordDictionary

        Dim Objr As New Roots

        Dim Objs As New Sounds

        Dim Objg As New Grammars


        For D = 0 To Sound.Count - 1

            Objs.Add(Sound(D))

        Next
        For J = 0 To root.Count - 1

            ' Rebuilds each root through Roots.Add from its Root and Description fields, so the
            ' new list holds its own RootBody values.
            Objr.Add(root(J).Root, root(J).Description)
        Next

        For G = 0 To gtype.Count - 1

            Objg.Add(gtype(G))

        Next
        ' WordDictionary.Add assigns these new collections directly, replacing the empty ones
        ' created by its field initializers.
        Objwd.Add(word, AltSpell, Objs, Objg, Objr, def, example)

        Me.InnerList.Add(Objwd)

    End Sub
    ''' <summary>
    ''' Unlike the overload above, this passes the source entry's Sounds, Grammars and Roots objects
    ''' straight through. The new entry and the source then share those collections, so an item
    ''' added to one appears in the other; only the string fields become separate values.
    ''' </summary>
    Public Sub Add(ByVal ObjWordDictionary As WordDictionary)
        Dim ObjNewWordDictionary As New WordDictionary
        ObjNewWordDictionary.Add(ObjWordDictionary.Word, ObjWordDictionary.AltSpell, ObjWordDictionary.Sounds, ObjWordDictionary.Grammars, ObjWordDictionary.Roots, ObjWordDictionary.Definition, ObjWordDictionary.Example)
        Me.InnerList.Add(ObjNewWordDictionary)
    End Sub
    Default Public ReadOnly Property Item(ByVal index As Integer) As WordDictionary
        Get
            Return CType(Me.InnerList.Item(index), WordDictionary)
        End Get
    End Property
End Class
''' <summary>
''' One dictionary entry made of scalar strings plus sound, root and grammar lists. Definition has
''' no setter, so it changes only through Add.
''' </summary>
Public Class WordDictionary
    Private VWord As String
    Private VAltSpell As String
    Private VDef As String
    Private VExample As String
    ''' <summary>
    ''' These initial empty collections stay in place until Add replaces them with the passed
    ''' references.
    ''' </summary>
    Public Sounds As New Sounds
    Public Roots As New Roots
    Public Grammars As New Grammars
    Property Word() As String
        Get
            Return VWord
        End Get
        Set(ByVal Value As String)
            VWord = Value
        End Set
    End Property
    Property AltSpell() As String
        Get
            Return VAltSpell
        End Get
        Set(ByVal Value As String)
            VAltSpell = Value
        End Set
    End Property
    ReadOnly Property Definition() As String
        Get
            Return VDef
        End Get
    End Property
    Property Example() As String
        Get
            Return VExample
        End Get
        Set(ByVal Value As String)
            VExample = Value
        End Set
    End Property

    ''' <summary>
    ''' Overwrites every field of the entry. The collection fields take the passed references as
    ''' they are, so passing Nothing leaves that field Nothing.
    ''' </summary>
    Public Sub Add(ByVal pWord As String, ByVal pAltSpell As String, ByVal psound As Sounds, ByVal pGType As Grammars, ByVal pRoot As Roots, ByVal pDef As String, ByVal pexample As String)
        VWord = pWord
        VDef = pDef
        VExample = pexample
        VAltSpell = pAltSpell
        Me.Grammars = pGType
        Me.Sounds = psound
        Me.Roots = pRoot
    End Sub
End Class

Public Class Sounds
    Inherits System.Collections.CollectionBase

    Public Sub Add(ByVal strsound As String)
        Me.InnerList.Add(strsound)
    End Sub
    Default Public ReadOnly Property Sound(ByVal Index As Integer) As String
        Get
            Return CType(Me.InnerList.Item(Index), String)
        End Get
    End Property
End Class

Public Class Grammars
    Inherits System.Collections.CollectionBase

    Public Sub Add(ByVal strGrammar As String)
        Me.InnerList.Add(strGrammar)
    End Sub

    Default Public ReadOnly Property Grammar(ByVal index As Integer) As String
        Get
            Return CType(Me.InnerList.Item(index), String)
        End Get
    End Property
End Class

''' <summary>
''' RootBody is a value type, so the Roots indexer returns a copy, and setting Root or Description
''' on that result leaves the stored item unchanged.
''' </summary>
Public Structure RootBody
    Public Root As String
    Public Description As String
End Structure


Public Class Roots
    Inherits System.Collections.CollectionBase

    ''' <summary>
    ''' Wraps the two strings in a new RootBody so that callers never have to build the structure
    ''' themselves.
    ''' </summary>
    Public Sub Add(ByVal pRtype As String, ByVal pRdef As String)
        Dim ObjR As New RootBody
        ObjR.Root = pRtype
        ObjR.Description = pRdef
        Me.InnerList.Add(ObjR)
    End Sub
    Default Public ReadOnly Property Item(ByVal index As Integer) As RootBody
        Get
            Return CType(Me.InnerList.Item(index), RootBody)
        End Get
    End Property
End Class

''' <summary>
''' Add takes only STDefEx, so the cast in the Example indexer holds for items added through this
''' class.
''' </summary>
Public Class DefEx
    Inherits System.Collections.CollectionBase
    Default Public ReadOnly Property Example(ByVal ind As Integer) As STDefEx
        Get
            Return CType(Me.InnerList.Item(ind), STDefEx)
        End Get
    End Property
    Public Sub Add(ByVal value As STDefEx)
        InnerList.Add(value)
    End Sub
End Class

Public Class WDE
    Private vword As String
    ''' <summary>
    ''' A new DefEx is created with each WDE, so its list is empty but usable from the start.
    ''' </summary>
    Public DefinitionExample As New DefEx
    Property Word() As String
        Get
            Return vword
        End Get
        Set(ByVal Value As String)
            vword = Value
        End Set
    End Property
End Class
Public Class WordDefinitionExample
    Inherits System.Collections.CollectionBase
    Public Sub Add(ByVal value As WDE)
        Me.InnerList.Add(value)
    End Sub
    Default Public ReadOnly Property Item(ByVal Index As Integer) As WDE
        Get
            Return CType(Me.InnerList.Item(Index), WDE)
        End Get
    End Property
End Class
''' <summary>
''' Pairs a word with its numeric WID. As a structure, each item read through WordIDs.Item is a
''' copy.
''' </summary>
Public Structure WordWID
    Public Word As String
    Public WID As Long
End Structure
Public Class WordIDs
    Inherits System.Collections.CollectionBase

    ''' <summary>
    ''' Builds the WordWID inside the method, so callers pass plain values and the list stores its
    ''' own copy.
    ''' </summary>
    Public Sub Add(ByVal Word As String, ByVal WID As Long)

        Dim ObjW As New WordWID

        ObjW.Word = Word
        ObjW.WID = WID
        Me.InnerList.Add(ObjW)

    End Sub
    Default Public ReadOnly Property Item(ByVal Index As Integer) As WordWID
        Get
            Return CType(Me.InnerList.Item(Index), WordWID)
        End Get
    End Property
End Class
Public Class WordGrammar
    Private pWord As String
    ''' <summary>
    ''' A new Grammars is created with each WordGrammar, so grammar strings can be added straight
    ''' away.
    ''' </summary>
    Public Grammars As New Grammars
    Property Word() As String
        Get
            Return pWord
        End Get
        Set(ByVal Value As String)
            pWord = Value
        End Set
    End Property
End Class
Public Class WordGrammars
    Inherits System.Collections.CollectionBase

    Public Sub Add(ByVal WordGrammar As WordGrammar)
        Me.InnerList.Add(WordGrammar)
    End Sub
    Default ReadOnly Property Item(ByVal Index As Integer) As WordGrammar
        Get
            Return CType(Me.InnerList.Item(Index), WordGrammar)
        End Get
    End Property
End Class
Public Class WordRoot
    Private pWord As String
    ''' <summary>
    ''' A new Roots is created with each WordRoot, and its entries are Root and Description pairs
    ''' added through Roots.Add.
    ''' </summary>
    Public RootLanguage As New Roots
    Property Word() As String
        Get
            Return pWord
        End Get
        Set(ByVal Value As String)
            pWord = Value
        End Set
    End Property

End Class
Public Class WordRoots
    Inherits System.Collections.CollectionBase
    Public Sub Add(ByVal WordRoot As WordRoot)
        Me.InnerList.Add(WordRoot)
    End Sub
    Default ReadOnly Property Item(ByVal Index As Integer) As WordRoot
        Get
            Return CType(Me.InnerList.Item(Index), WordRoot)
        End Get
    End Property
End Class
Public Class WordSound
    Private pWord As String
    ''' <summary>
    ''' A new Sounds is created with each WordSound, so the sound list exists before the first add.
    ''' </summary>
    Public Sound As New Sounds
    Property Word() As String
        Get
            Return pWord
        End Get
        Set(ByVal Value As String)
            pWord = Value
        End Set
    End Property
End Class
Public Class WordSounds
    Inherits System.Collections.CollectionBase
    ''' <summary>
    ''' Visual Basic ignores case in names, so callers can write Add or add for this method.
    ''' </summary>
    Public Sub add(ByVal WordSound As WordSound)
        Me.InnerList.Add(WordSound)
    End Sub
    Default ReadOnly Property Item(ByVal Index As Integer) As WordSound
        Get
            Return CType(Me.InnerList.Item(Index), WordSound)
        End Get
    End Property
End Class
''' <summary>
''' A value type holding three Long IDs, so items read through Gram_s.Item are copies, and a field
''' not assigned by Add stays 0.
''' </summary>
Public Structure Gram
    Public GID As Long
    Public DID As Long
    Public WID As Long
End Structure
Public Class Gram_s
    Inherits System.Collections.CollectionBase

    ''' <summary>
    ''' WID keeps the Long default of 0, so a reader cannot tell it apart from an explicit WID of 0.
    ''' </summary>
    Public Sub Add(ByVal GID As Long, ByVal DID As Long)
        Dim ObjG As New Gram
        ObjG.GID = GID
        ObjG.DID = DID
        Me.InnerList.Add(ObjG)
    End Sub
    ''' <summary>
    ''' The parameters run GID, WID, DID, unlike the two-argument overload, where DID comes second.
    ''' For example, Add(1, 2, 3) stores GID 1, WID 2 and DID 3.
    ''' </summary>
    Public Sub Add(ByVal GID As Long, ByVal WID As Long, ByVal DID As Long)
        Dim ObjG As New Gram
        ObjG.GID = GID
        ObjG.DID = DID
        ObjG.WID = WID
        Me.InnerList.Add(ObjG)
    End Sub
    Default Public ReadOnly Property Item(ByVal Index As Integer) As Gram
        Get
            Return CType(Me.InnerList.Item(Index), Gram)
        End Get
    End Property
End Class
