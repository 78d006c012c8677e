''' <summary>
''' Late-bound wrappers that read code model members, such as element collections, names, kinds,
''' prototypes and start or end points, from arguments typed only as Object, so one call serves any
''' code model object that has the member. Visual Basic resolves each member at run time, so an
''' object lacking it throws at the call rather than failing to compile.
''' </summary>
Module VCLateBinding

    Public Function FcmElements(ByVal fcmX As Object) As Object
        Return fcmX.CodeElements
    End Function

    Public Function ElementMembers(ByVal ceParent As Object) As EnvDTE.CodeElements
        Return ceParent.Members
    End Function


    ' CodeElements
    Public Function FcmElementsCount(ByVal fcmX As Object) As Integer
        Return fcmX.CodeElements.Count
    End Function

    Public Function ElementI(ByVal fcmX As Object, _
                             ByVal i As Integer) As Object

        ' Indexes the collection FcmElements returns with Item(i), using whatever base that
        ' collection defines.
        Return FcmElements(fcmX).Item(i)
    End Function

    ' CodeElement
    Public Function ElementName(ByVal ceX As Object) As String
        Return ceX.Name
    End Function

    Public Function ElementKind(ByVal ceX As Object) As EnvDTE.vsCMElement
        Return ceX.Kind
    End Function

    ' CodeRef
    Public Function ElementMustImplement(ByVal ceX As Object) As Boolean
        Return ceX.MustImplement
    End Function

    ' CodeFunction
    Public Function ElementPrototype( _
        ByVal ceX As Object, _
        ByVal prototype As EnvDTE.vsCMPrototype _
    ) As String

        Return ceX.Prototype(prototype)
    End Function


    Public Function ElementStartPoint( _
        ByVal ceX As Object, _
        Optional ByVal part As EnvDTE.vsCMPart = CType(-1, EnvDTE.vsCMPart) _
    ) As EnvDTE.TextPoint

        ' -1 marks an omitted part, choosing the StartPoint property over GetStartPoint(part).
        If part = CType(-1, EnvDTE.vsCMPart) Then
            Return ceX.StartPoint
        Else
            Return ceX.GetStartPoint(part)
        End If
    End Function

    Public Function ElementEndPointOf( _
        ByVal ceX As Object, _
        ByVal part As EnvDTE.vsCMPart, _
        ByVal where As EVCWhere _
    ) As EnvDTE.TextPoint

        ' The EVCWhere value is passed as its Integer, 0 to 2.
        Return ceX.EndPointOf(part, CInt(where))
    End Function

    Public Function ElementStartPointOf( _
        ByVal ceX As Object, _
        ByVal part As EnvDTE.vsCMPart, _
        ByVal where As EVCWhere _
    ) As EnvDTE.TextPoint

        Return ceX.StartPointOf(part, CInt(where))
    End Function


    Public Function ElementEndPoint( _
        ByVal ceX As Object, _
        Optional ByVal part As EnvDTE.vsCMPart = CType(-1, EnvDTE.vsCMPart) _
    ) As EnvDTE.TextPoint

        ' Same -1 marker as in ElementStartPoint, choosing EndPoint over GetEndPoint(part).
        If part = CType(-1, EnvDTE.vsCMPart) Then
            Return ceX.EndPoint
        Else
            Return ceX.GetEndPoint(part)
        End If
    End Function

End Module

''' <summary>
''' Where a VC++ code element's point lies, as the VC code model's EndPointOf/StartPointOf take it (its vsCMWhere).
''' </summary>
Public Enum EVCWhere
    vsCMWhereDefault = 0
    vsCMWhereDeclaration = 1
    vsCMWhereDefinition = 2
End Enum
