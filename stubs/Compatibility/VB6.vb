' Stand-in for the VB6 compatibility library (Microsoft.VisualBasic.Compatibility), which is not
' to be had here: only the members that src/OADisks.vb calls.
Namespace VB6

  ' A string that always holds exactly its length in characters: padded with spaces or cut on set.
  Public Class FixedLengthString
    Private ReadOnly mLength As Integer
    Private mValue As String

    Public Sub New(ByVal length As Integer)
      mLength = length
      Value = ""
    End Sub

    Public Property Value() As String
      Get
        Return mValue
      End Get
      Set(ByVal value As String)
        mValue = Left(value & Space(mLength), mLength)
      End Set
    End Property
  End Class

End Namespace
