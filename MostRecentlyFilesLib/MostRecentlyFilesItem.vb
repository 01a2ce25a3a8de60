Option Compare Text
Option Explicit
Option Infer On
Option Strict On
Imports System.ComponentModel
Imports System.IO
Public Class MostRecentlyFilesItem
    Inherits System.Windows.Forms.ToolStripMenuItem
    '
    '
    Protected _MaxShortenPathLength As Integer = 30
    Public Const DefaultText As String = "Recent File"
    Protected _OwnerItem As MostRecentlyFiles
    Private _FileName As String
    ''' <summary> 重置 to prevent inherited properties from being serialized to designers
    ''' </summary>>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>
    ''' </remarks>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public NotOverridable Overrides Property Text() As String
        Get
            Try
                If Me.Enabled Then
                    ' Index is -1 when the item is not in its owner's list, which gives "&0",
                    ' and 0 when there is no owner, which gives "&1".
                    Dim iIndex As Integer = Me.Index + 1
                    Dim sShortenPathname = ShortenPathname(Me.FileName)
                    '
                    If iIndex < 10 Then
                        ' The ampersand makes the digit the menu access key, so entries 1 to 9
                        ' show "&1" to "&9" and can be chosen from the keyboard.
                        Return "&" & CStr(iIndex) & "  " & sShortenPathname
                    ElseIf iIndex = 10 Then
                        ' The tenth entry puts the access key on the 0, so it is still
                        ' reachable by one key; entries past 10 get no access key.
                        Return "1&0  " & sShortenPathname
                    Else
                        Return CStr(iIndex) & "  " & sShortenPathname
                    End If
                Else
                    ' A disabled item always shows the placeholder, whatever FileName holds;
                    ' the setter ignores assigned text because the caption is always derived.
                    Return DefaultText
                End If
            Catch ex As Exception
                If ErrMsg(ex) Then Stop
                Return Nothing
            End Try
        End Get
        Set(ByVal value As String)
        End Set
    End Property
    ''' <summary> Clear DropDownItems
    ''' </summary>>
    ''' <value>ToolStripItemCollection</value>
    ''' <returns>ToolStripItemCollection</returns>
    ''' <remarks>
    ''' </remarks>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows ReadOnly Property DropDownItems() As ToolStripItemCollection
        Get
            Try
                Return MyBase.DropDownItems
            Catch ex As Exception
                If ErrMsg(ex) Then Stop
                Return Nothing
            End Try
        End Get
    End Property
    ''' <summary> Provide a way to reference, obtain DropDownItems, from deserialization
    ''' </summary>>
    ''' <value>ToolStripItemCollection</value>
    ''' <returns>ToolStripItemCollection</returns>
    ''' <remarks>
    ''' </remarks>
    Protected Function OwnerDropDownItems() As ToolStripItemCollection
        ' When set, the base owner must be a ToolStripMenuItem, or the DirectCast throws.
        If MyBase.OwnerItem IsNot Nothing Then
            Return DirectCast(MyBase.OwnerItem, ToolStripMenuItem).DropDownItems
        ElseIf Me.Parent IsNot Nothing Then
            Return Me.Parent.Items
        ElseIf Me.Owner IsNot Nothing Then
            Return Me.Owner.Items
        Else
            ' A fresh empty collection is returned instead of Nothing; adding to it changes no
            ' visible menu.
            Return New ToolStripItemCollection(New ToolStrip, New ToolStripItem() {})
        End If
    End Function
    ''' <summary> Returns most recently files owner item 
    ''' </summary>>
    ''' <returns>MostRecentlyFiles or System.Windows.Forms.ToolStripMenuItem</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function OwnerItem() As ToolStripMenuItem
        If _OwnerItem Is Nothing Then
            Return CType(MyBase.OwnerItem, ToolStripMenuItem)
        Else
            ' The MostRecentlyFiles owner given to Initialize takes precedence over the base
            ' owner.
            Return _OwnerItem
        End If
    End Function
    ''' <summary> Length, in characters, of shortened pathname
    ''' </summary>>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks>
    ''' </remarks>
    <System.ComponentModel.DefaultValue(30)>
    Public Property MaxShortenPathLength() As Integer
        Get
            Return _MaxShortenPathLength
        End Get
        Set(ByVal value As Integer)
            ' Values under 16 are raised to 16.
            _MaxShortenPathLength = If(value < 16, 16, value)            'minimum 16
        End Set
    End Property
    ''' <summary> Returns 0 thru (owner drop down items count - 1) if item is in owner items collection, -1 if not found, 0 if there is no owner
    ''' </summary>>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks>
    ''' </remarks>
    Public ReadOnly Property Index() As Integer
        Get
            Try
                ' An item without a MostRecentlyFiles owner counts as position 0.
                If _OwnerItem Is Nothing Then Return 0              'if still not deserialized or owner is not MostRecentlyFiles item
                Return _OwnerItem.IndexOf(Me)                            'returns -1 if not found in collection
            Catch ex As Exception
                If ErrMsg(ex) Then Stop
                Return Nothing
            End Try
        End Get
    End Property
    ''' <summary> Shorten pathspec
    ''' </summary>>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>Example: C:\Program Files\Microsoft Office\Office12\OIS.DLL (33 chars) becomes C:\Program Files\...\Office12\OIS.DLL (30 chars)
    ''' </remarks>
    Public Function ShortenPathname(ByVal sPathName As String) As String
        Dim sRoot As String
        Dim sParts As String()
        Dim MaxPartIndex As Integer
        Dim iMax, iMaxIndex, iNewLength, i, j, k As Integer            'loops
        '
        Try
            If String.IsNullOrEmpty(sPathName) Then Return ""
            '
            If sPathName.Length <= MaxShortenPathLength Then Return sPathName
            '
            sRoot = Path.GetPathRoot(sPathName)                         'subdirectory or drive: where the part to replace begins
            ' A drive root such as "C:\" is 3 characters and already ends in a separator; a
            ' network root such as "\\server\share" does not, so one is added here.
            If sRoot.Length > 3 Then sRoot &= Path.DirectorySeparatorChar   'subdirectory root, example \\network\d$\level1\level2
            ' Splitting on both separator kinds lets forward slashes work too, but the rebuilt
            ' path below always uses backslashes.
            sParts = sPathName.Substring(sRoot.Length).Split(New Char() {Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar})
            MaxPartIndex = sParts.GetLength(0) - 1    'the part-to-truncate index to truncate
            '
            If sParts.GetLength(0) = 1 Then                              'if sPathName = "myfile.txt"
                ' A file name of 5 characters or fewer is returned whole, even if the path is
                ' over the limit.
                If sParts(0).Length <= 5 Then Return sPathName           'there is not enough text to shorten
                ' Here the limit cannot hold both the root and a useful stub, so the result
                ' may be longer than MaxShortenPathLength.
                If sRoot.Length + 6 >= MaxShortenPathLength Then        'serious problem at this point
                    Return sRoot & sParts(0).Substring(0, 3) & "..."
                Else
                    ' The result is exactly the limit: with 30, the first 27 characters plus
                    ' "..." make 30.
                    Return sPathName.Substring(0, MaxShortenPathLength - 3) & "..."
                End If
            End If
            '
            ' Get largest part
            '
            If sRoot.Length + 4 + sParts(MaxPartIndex).Length > MaxShortenPathLength Then   'if shorten by moving subdirectories to ellipse is not enough
                sRoot &= "...\"                                         'Truncate from the end of the final section (shorten the file name part)
                iMax = sParts(MaxPartIndex).Length
                ' A short file name is kept whole after the ellipsis, even when this goes over
                ' the limit.
                If iMax < 6 Then Return sRoot & sParts(MaxPartIndex)
                If sRoot.Length + 6 >= MaxShortenPathLength Then    'serious problem at this point
                    iMax = 3
                Else
                    ' This width makes the result exactly the limit, e.g. 30 - 7 ("C:\...\") -
                    ' 3 = 20 name characters, then "...".
                    iMax = MaxShortenPathLength - sRoot.Length - 3
                End If
                Return sRoot & sParts(MaxPartIndex).Substring(0, iMax) & "..."
            End If
            '
            If sParts.GetLength(0) = 2 Then  '3 characters can well spare 0-2 characters
                ' With one folder and a file name, the folder is the only part that can be
                ' replaced.
                Return sRoot & "...\" & sParts(1)  'No need for i = 1 To sParts.GetLength(0) - 1 code
            End If
            '
            ' Largest section may not be first section
            '
            iMax = 0
            iMaxIndex = 0                                               'default to first section
            ' The file name is never replaced; ties keep the earlier folder because the
            ' comparison is strict.
            For i = 0 To MaxPartIndex - 1                    'Potentially look in every PATH section EXCEPT the final filename (and extension)
                If sParts(i).Length > iMax Then
                    iMaxIndex = i
                    iMax = sParts(i).Length
                End If
            Next
            ' Replacing the longest folder with "..." saves its length less 3.
            iNewLength = sPathName.Length - iMax + 3                    'avoid loop if not necessary
            ' j is the first folder kept after the ellipsis; folders iMaxIndex to j - 1 are
            ' dropped.
            j = iMaxIndex + 1                                           'sections before and after largest part
            '
            Do While iNewLength > MaxShortenPathLength
                ' The ellipsis grows one folder to the left, then one to the right,
                ' alternating until the estimate fits.
                If iMaxIndex > 0 Then
                    iMaxIndex -= 1
                    ' Each absorbed folder is counted as saving its length less one.
                    iNewLength -= (sParts(iMaxIndex).Length - 1)
                End If
                If iNewLength <= MaxShortenPathLength Then Exit Do
                '
                If j < MaxPartIndex Then
                    iNewLength -= (sParts(j).Length - 1)
                    j += 1
                End If
                ' Once no folders remain on either side, the loop stops even if the estimate
                ' is still over the limit.
                If (iMaxIndex = 0) AndAlso (j = MaxPartIndex) Then Exit Do    'must exit when all parts are reduced to 1 character
            Loop
            '
            ' Build shortened PATH
            '
            For i = 0 To iMaxIndex - 1
                sRoot &= sParts(i) & "\"
            Next
            sRoot &= "...\"                                             'add current
            For k = j To MaxPartIndex - 1
                sRoot &= sParts(k) & "\"
            Next
            Return sRoot & sParts(MaxPartIndex)
            '
        Catch ex As Exception
            If ErrMsg(ex) Then Stop
            Return ""
        End Try
    End Function
    ''' <summary> Custom data as string
    ''' </summary>>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>
    ''' </remarks>
    <System.ComponentModel.DefaultValue("")>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Tag() As String
        Get
            Return CType(MyBase.Tag, String)
        End Get
        Set(ByVal value As String)
            MyBase.Tag = value
        End Set
    End Property
    ''' <summary> Reset to prevent serialization to designer of inherited property code
    ''' </summary>>
    ''' <value>System.Drawing.Size</value>
    ''' <returns>System.Drawing.Size</returns>
    ''' <remarks>
    ''' </remarks>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public NotOverridable Overrides Property Size() As Size
        Get
            Return MyBase.Size
        End Get
        Set(ByVal value As Size)
            MyBase.Size = value
        End Set
    End Property
    ''' <summary> Enable item based on whether the value is an existing file pathname
    ''' </summary>>
    ''' <value>Boolean indicates whether the enable status is set</value>
    ''' <returns>Boolean indicates item enabled status</returns>
    ''' <remarks>
    ''' </remarks>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Overrides Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal value As Boolean)
            If value Then
                MyBase.Enabled = True
            Else
                ' The base text is set directly because the overridden Text setter discards
                ' values.
                MyBase.Text = DefaultText
                MyBase.Enabled = False
            End If
        End Set
    End Property
    ''' <summary> Initial setup of item for adding an item to a most recently used collection
    ''' </summary>>
    ''' <remarks>
    ''' </remarks>
    Sub New(ByVal vOwnerItem As MostRecentlyFiles, ByVal sFileName As String, eventHandler As EventHandler)
        Initialize(vOwnerItem, sFileName, eventHandler)
    End Sub
    ''' <summary> Initial setup of item for adding an item to a most recent file collection
    ''' </summary>>
    ''' <remarks>
    ''' </remarks>
    Protected Sub New()
        ' The designer path starts disabled, so the item shows the placeholder until it is set
        ' up.
        Enabled = False
    End Sub
    ''' <summary> Initialize
    ''' </summary>>
    ''' <remarks>
    ''' </remarks>
    Public Sub Initialize(ByVal vOwnerItem As MostRecentlyFiles, ByVal sFilename As String, eventHandler As EventHandler)
        Try
            _OwnerItem = vOwnerItem
            ' Setting FileName does not change Enabled; the path only shows once the item is
            ' enabled.
            FileName = sFilename
            ' Every call subscribes again, so calling Initialize twice on one item runs the
            ' handler twice per click.
            AddHandler Click, eventHandler
        Catch ex As Exception
            If ErrMsg(ex) Then Stop
        End Try
    End Sub
    ''' <summary> Set filename
    ''' </summary>>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>
    ''' </remarks>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property FileName() As String
        Get
            Return _FileName
        End Get
        Set(ByVal value As String)
            _FileName = value
            ' The base text takes the derived caption, so that the item is sized to show it.
            MyBase.Text = Me.Text
        End Set
    End Property
End Class
