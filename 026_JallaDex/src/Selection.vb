Imports ModelInterfaces

''' <summary>Interface to specify changeable (checkable) cells</summary>
Public Interface ISelection
    ''' <summary>Specifies, if the value contained in the cell is checkable</summary>
    ''' <param name="valueObj">Plain value object</param>
    Function CanCheck(ByVal valueObj As IGetValue) As Boolean
    ''' <summary>Returns the state of a checkbox</summary>
    ''' <param name="valueObj">Plain value object</param>
    Function GetIsChecked(ByVal valueObj As IGetValue) As Boolean
    ''' <summary>Called when a cell was clicked</summary>
    ''' <param name="valueObj">Value that was clicked</param>
    Function SwapIsChecked(ByVal valueObj As IGetValue) As Boolean
End Interface
