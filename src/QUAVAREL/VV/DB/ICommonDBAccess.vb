Namespace QUAVAREL.VV.DB
''' <summary>
''' Contract for table access classes: three writes that report success as a Boolean and two reads
''' that return a DataTable.
''' </summary>
Public Interface ICommonDBAccess

    ''' <summary>
    '''  Insert
    ''' </summary>
    Function Insert() As Boolean
    
    ''' <summary>
    '''  Update
    ''' </summary>
    Function Update() As Boolean
    
    ''' <summary>
    '''  Delete
    ''' </summary>
    Function Delete() As Boolean
    
    ''' <summary>
    '''  SelectOne
    ''' </summary>
    Function SelectOne() As DataTable
    
    ''' <summary>
    '''  SelectAll
    ''' </summary>
    Function SelectAll() As DataTable
End Interface
End Namespace
