''' <summary>
''' Names the URL actions; undefined is the default zero value.
''' </summary>
Public Enum URLAction
    undefined

    view

    create

    update

    delete

    list
End Enum
