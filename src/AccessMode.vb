''' -----------------------------------------------------------------------------
''' <summary>
''' This enum is used to set the accessmode of a the AddPresentation Screen, 
''' i.e the user can open or save a presentation using that screen
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Public Enum AccessMode

    ''' <summary>
    ''' Screen accessed for saving the presentation doc
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Save

    ''' <summary>
    ''' Screen accessed for opening the presentation doc
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Open

End Enum
