' Defines a list item type that stores a URL string alongside its text. LinkListView recognises
' items of this type as hoverable, clickable links.
Imports System.Windows.Forms

Namespace ComponentOwl.BetterListView.Samples.VB
  
  ''' <summary>
  '''  Represents a link item.
  ''' </summary>
  Friend NotInheritable Class LinkItem
    Inherits ComponentOwl.BetterListView.BetterListViewItem
    
    Private m_Url As String
    
    ''' <summary>
    '''  Standard constructor.
    ''' </summary>
    Public Sub New()
    End Sub
    
    Public Property Url() As String
      Get
        Return Me.m_Url
      End Get
      Set
        Me.m_Url = value
      End Set
    End Property
    
  End Class
  
End Namespace
