''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
''' ID list 
''' @Class    DshIdList
''' @Version  V1.0
Public Class DshIdList
  ''' <summary>
  ''' id_count is the only bound ck_i checks. Every indexed getter and setter below goes through
  ''' ck_i, including the ones for str_id_list and name_list.
  ''' </summary>
  Private id_count As Integer
  Public   id_list() As UInteger

  Private str_id_count As Integer
  Public   str_id_list() As String

  Private name_count As Integer
  Public   name_list() As String

  ''' <summary>
  ''' Each count sizes its array to that many slots (indices 0 to count-1). A count of zero or less
  ''' leaves that array Nothing. For example, New(3, 0, 3) gives id_list and name_list three slots
  ''' each and no str_id_list.
  ''' </summary>
  Public Sub New(ByVal n1 As Integer, ByVal n2 As Integer, ByVal n3 As Integer)
    id_count = 0
    str_id_count = 0
    name_count = 0
    id_count = n1
    If (n1 > 0) Then
      ReDim Me.id_list(n1 - 1)
    End If

    str_id_count = n2
    If (n2 > 0) Then
      ReDim Me.str_id_list(n2 - 1)
    End If

    name_count = n3
    If (n3 > 0) Then
      ReDim Me.name_list(n3 - 1)
    End If
  End Sub

  Private Sub New()
    id_count = 0
    str_id_count = 0
    name_count = 0
  End Sub

  ''' <summary>
  ''' ReDim without Preserve drops all earlier entries. If a count is zero or less, the count still
  ''' changes but the previous array is kept as it was.
  ''' </summary>
  Public Sub init_list(ByVal n1 As Integer, ByVal n2 As Integer, ByVal n3 As Integer)
    id_count = n1
    If (n1 > 0) Then
      ReDim Me.id_list(n1 - 1)
      id_count = n1
    End If

    str_id_count = n2
    If (n2 > 0) Then
      ReDim Me.str_id_list(n2 - 1)
      str_id_count = n2
    End If

    name_count = n3
    If (n3 > 0) Then
      ReDim Me.name_list(n3 - 1)
    End If
  End Sub

  ''' <summary>
  ''' An index is valid when 0 &lt;= i &lt; id_count. For example, with id_count = 3, ck_i(2) is
  ''' True and ck_i(3) is False.
  ''' </summary>
  Private Function ck_i(ByVal i As Integer) As Boolean
    If (i < 0) Then
      Return False
    End If
    If (i >= id_count) Then
      Return False
    End If
    Return True
  End Function

  ''' <summary>
  ''' An out-of-range index is ignored silently; no error is raised.
  ''' </summary>
  Public Sub set_id(ByVal i As Integer, ByVal id As UInteger)
    If ck_i(i) = False Then
      Return
    End If
    id_list(i) = id
  End Sub

  Public Sub set_id(ByVal i As Integer, ByVal id As String)
    If ck_i(i) = False Then
      Return
    End If
    str_id_list(i) = id
  End Sub

  Public Function get_id(ByVal i As Integer) As UInteger
    ' An out-of-range index returns &HFFFFFFFF (UInteger.MaxValue) to mean "no id". A stored id
    ' equal to that value cannot be told apart from this result.
    If ck_i(i) = False Then Return &HFFFFFFFFUI
    Return id_list(i)
  End Function

  Public Function get_str_id(ByVal i As Integer) As String
    If ck_i(i) = False Then Return ""
    Return str_id_list(i)
  End Function

  Public Sub set_name(ByVal i As Integer, ByVal id As String)
    If ck_i(i) = False Then
      Return
    End If
    name_list(i) = id
  End Sub

  Public Function get_name(ByVal i As Integer) As String
    If ck_i(i) = False Then Return ""
    Return name_list(i)
  End Function

  ''' <summary>
  ''' This is a linear scan that returns the first match, so duplicate ids resolve to the lowest
  ''' index. It returns -1 when nothing matches.
  ''' </summary>
  Public Function search_id(ByVal id As UInteger) As Integer
    Dim n As Integer

    For n = 0 To id_count - 1
      If (id_list(n) = id) Then
        Return n
      End If
    Next
    Return -1
  End Function

  Public Function search_str_id(ByVal id As String) As Integer
    Dim n As Integer

    For n = 0 To str_id_count - 1
      If (str_id_list(n) = id) Then
        Return n
      End If
    Next n
    Return -1
  End Function

  Public Function search_name(ByVal name As String) As Integer
    Dim n As Integer

    For n = 0 To name_count - 1
      If (name_list(n) = name) Then
        Return n
      End If
    Next
    Return -1
  End Function

  ''' <summary>
  ''' This relies on name_list and id_list being parallel: the name found at index k maps to
  ''' id_list(k). An unmatched name gives &amp;HFFFFFFFF.
  ''' </summary>
  Public Function get_id_by_name(ByVal name As String) As UInteger
    Dim idx As Integer
    idx = search_name(name)
    If (idx <> -1) Then Return id_list(idx)
    Return &HFFFFFFFFUI
  End Function

  ''' <summary>
  ''' This is the reverse of get_id_by_name: the id found at index k maps to name_list(k). An
  ''' unknown id gives "".
  ''' </summary>
  Public Function get_name_by_id(ByVal id As UInteger) As String
    Dim idx As Integer

    idx = search_id(id)
    If (idx <> -1) Then Return name_list(idx)
    Return ""
  End Function

  Public Function get_id_count() As Integer
    Return Me.id_count
  End Function
End Class
