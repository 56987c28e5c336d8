''' <summary>
''' Forwards each Integer property's get and set straight to the member of the same name on
''' GUI.GUIcommon, so code using these module-level names reads and writes that shared storage
''' rather than a copy. The module keeps no state of its own. A value set here is seen at once
''' through GUI.GUIcommon, and the reverse also holds, so no order of calls or setup step is needed
''' beyond what GUI.GUIcommon itself requires.
''' </summary>
Module modLCADdwgVariables

    Friend Property HLcWnd As Integer
        Get
            Return GUI.GUIcommon.hLcWnd
        End Get
        Set(value As Integer)
            GUI.GUIcommon.hLcWnd = value
        End Set
    End Property

    Friend Property LGrid As Integer
        Get
            Return GUI.GUIcommon.LGrid
        End Get
        Set(value As Integer)
            GUI.GUIcommon.LGrid = value
        End Set
    End Property
    Friend Property HLcDrw As Integer
        Get
            Return GUI.GUIcommon.hLcDrw
        End Get
        Set(value As Integer)
            GUI.GUIcommon.hLcDrw = value
        End Set
    End Property

    Friend Property lObjects As Integer
        Get
            Return GUI.GUIcommon.lObjects
        End Get
        Set(value As Integer)
            GUI.GUIcommon.lObjects = value
        End Set
    End Property

    Friend Property lText As Integer
        Get
            Return GUI.GUIcommon.lText
        End Get
        Set(value As Integer)
            GUI.GUIcommon.lText = value
        End Set
    End Property

    Friend Property lCCTLabels As Integer
        Get
            Return GUI.GUIcommon.lCCTLabels
        End Get
        Set(value As Integer)
            GUI.GUIcommon.lCCTLabels = value
        End Set
    End Property

    Friend Property hBLock As Integer
        Get
            Return GUI.GUIcommon.hBLock
        End Get
        Set(value As Integer)
            GUI.GUIcommon.hBLock = value
        End Set
    End Property

    Friend Property lPts As Integer
        Get
            Return GUI.GUIcommon.lPts
        End Get
        Set(value As Integer)
            GUI.GUIcommon.lPts = value
        End Set
    End Property

    Friend Property Lccts As Integer
        Get
            Return GUI.GUIcommon.Lccts
        End Get
        Set(value As Integer)
            GUI.GUIcommon.Lccts = value
        End Set
    End Property

    Friend Property Lccts_thick As Integer
        Get
            Return GUI.GUIcommon.Lccts_thick
        End Get
        Set(value As Integer)
            GUI.GUIcommon.Lccts_thick = value
        End Set
    End Property

    Friend Property Lpole As Integer
        Get
            Return GUI.GUIcommon.Lpole
        End Get
        Set(value As Integer)
            GUI.GUIcommon.Lpole = value
        End Set
    End Property

    Friend Property Lpole_thick As Integer
        Get
            Return GUI.GUIcommon.Lpole_thick
        End Get
        Set(value As Integer)
            GUI.GUIcommon.Lpole_thick = value
        End Set
    End Property

    Friend Property lgnd As Integer
        Get
            Return GUI.GUIcommon.lgnd
        End Get
        Set(value As Integer)
            GUI.GUIcommon.lgnd = value
        End Set
    End Property

    Friend Property lNotes As Integer
        Get
            Return GUI.GUIcommon.lNotes
        End Get
        Set(value As Integer)
            GUI.GUIcommon.lNotes = value
        End Set
    End Property

    Friend Property Wfrm As Integer
        Get
            Return GUI.GUIcommon.Wfrm
        End Get
        Set(value As Integer)
            GUI.GUIcommon.Wfrm = value
        End Set
    End Property

    Friend Property Hfrm As Integer
        Get
            Return GUI.GUIcommon.Hfrm
        End Get
        Set(value As Integer)
            GUI.GUIcommon.Hfrm = value
        End Set
    End Property

    Friend Property Hmenu As Integer
        Get
            Return GUI.GUIcommon.Hmenu
        End Get
        Set(value As Integer)
            GUI.GUIcommon.Hmenu = value
        End Set
    End Property

End Module
