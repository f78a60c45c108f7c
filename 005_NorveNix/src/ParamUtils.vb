Module ParamUtils

#Region "Find, Get and Set Parameter Values in Shape"

    '		********************************************************************************
    '		Function:		EvaluateParameterExpression
    '
    '		Description:	Evaluates an expression. May be used to evaluate references
    '
    '		Arguments:	   	strExpr - A string containing the expression
    '		
    '		Returns:		Double precision value containing the evaluated value or 0
    '					The value cannot contain any units.
    '
    '		Date:  			July 21, 2015
    '		********************************************************************************
    Public Function EvaluateParameterExpression(ByVal objShape As Object, ByVal strExpr As String) As Double

        Dim intlShape As Object
        Dim lngParam As Long
        Dim dblResult As Double

        ' The expression is evaluated through a temporary parameter, so the shape needs an
        ' IntlShapeSet. One is added when it is missing, and that set stays on the shape after
        ' this function returns.
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIntlShapeSet).Count = 0 Then
            intlShape = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIntlShapeSet).Add
        Else
            intlShape = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIntlShapeSet).Item(1)
        End If

        If intlShape IsNot Nothing Then
            ' The helper parameter is created with length units under the name "_TEMP". Its
            ' handle is the only link to it, so it must be used for the expression, the value
            ' and the delete below.
            lngParam = intlShape.CreateNewParameter(IronCADCOMInterop.EyeParameterTypes.eyeLengthUnits, "_TEMP", 0)
            ' The value must be read after the expression is set and before the parameter is
            ' deleted, because the result only exists on this temporary parameter.
            intlShape.ParameterExpression(lngParam) = strExpr
            dblResult = intlShape.ParameterValue(lngParam)
            ' Deleting the helper keeps it out of the shape's parameter list, so later scans
            ' by GetParamsInShape do not see it. The IntlShapeSet added above is not removed.
            intlShape.DeleteParameter(lngParam)
        End If

        ' When no IntlShapeSet could be obtained, dblResult keeps its default of 0. A failed
        ' set and an expression that evaluates to 0 both return 0.
        Return dblResult

    End Function

#End Region

#Region "Find, Get and Set Parameter Values in Shape"

    '		********************************************************************************
    '		Function:		GetParamInShape
    '
    '		Description:	Find a parameter in the IntlShapeSet of a Part and get its name,
    '						value, formula, etc.
    '
    '		Arguments:	   	objShape - the Part in question
    '				   		strParName - the name of the parameter we are looking for
    '				   		ref dValue - a parameter to hold the parameter value (if found)
    '				   		ref dExpression - a parameter to hold the expression (if any)
    '
    '		Returns:		Long with the handle of the parameter, or -1 if not found
    '
    '		Date:  			July 2, 2015
    '		********************************************************************************
    Public Function GetParamInShape(ByVal objShape As Object, ByVal strParName As String,
                                    Optional ByRef dValue As Double = 0,
                                    Optional ByRef dExpression As String = "") As Long

        ' -1 means not found. It is returned when the shape has no IntlShapeSet or when no
        ' parameter name matches.
        GetParamInShape = -1
        Dim i As Integer
        Dim objIntlShapeSet As Object
        Dim lThisParHandle As Long

        ' Only the first IntlShapeSet is searched. Unlike the Set*ParamInShape functions, this
        ' one never adds a set to the shape.
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIntlShapeSet).Count > 0 Then

            objIntlShapeSet = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIntlShapeSet).Item(1)

            ' Parameter positions run from 1 to NumberOfParameters. GetParameterAt turns a
            ' position into the handle that every other parameter call expects.
            For i = 1 To objIntlShapeSet.NumberOfParameters

                lThisParHandle = objIntlShapeSet.GetParameterAt(i)

                ' Names are compared after ToLower, so "Width" matches "width", and the first
                ' match wins. strParName must not be Nothing because ToLower is called on it.
                If objIntlShapeSet.ParameterName(lThisParHandle).ToString.ToLower = strParName.ToLower Then

                    ' dExpression and dValue are written only on a match. Otherwise the
                    ' caller's variables keep whatever they held before the call.
                    dExpression = objIntlShapeSet.ParameterExpression(lThisParHandle)
                    dValue = objIntlShapeSet.ParameterValue(lThisParHandle)
                    GetParamInShape = lThisParHandle

                    Exit For
                End If

            Next
        End If

    End Function

    '		********************************************************************************
    '		Function:		SetParamValueInShape
    '
    '		Description:	Find a parameter in the IntlShapeSet of a Part and set its value
    '
    '		Arguments:	   	objShape - the Part in question
    '				   		strParName - the name of the parameter we are looking for
    '				   		dValue - the new value to assign
    '
    '		Returns:		Nothing
    '
    '		Date:  			August 17, 2005
    '		********************************************************************************
    Public Sub SetParamValueInShape(ByVal objShape As Object,
                                        ByVal strParName As String,
                                        ByVal dValue As Double)

        Dim i As Integer
        Dim objIntlShapeSet As Object
        Dim lThisParHandle As Long

        ' Nothing is created here. When the shape has no IntlShapeSet or the name is not
        ' found, the call returns without changing anything and gives no sign of it.
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIntlShapeSet).Count > 0 Then
            objIntlShapeSet = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIntlShapeSet).Item(1)

            For i = 1 To objIntlShapeSet.NumberOfParameters

                lThisParHandle = objIntlShapeSet.GetParameterAt(i)

                ' Same case-insensitive name match as GetParamInShape.
                If objIntlShapeSet.ParameterName(lThisParHandle).ToString.ToLower = strParName.ToLower Then

                    objIntlShapeSet.ParameterValue(lThisParHandle) = dValue

                    Exit For
                End If

            Next
        End If

    End Sub

    '		********************************************************************************
    '		Function:		DoesParameterExist
    '
    '		Description:	Checks if a parameter is already in a Shape 
    '
    '		Arguments:	    objShape - Shape that will be checked
    '                       strParName - Name of the parameter
    '
    '		Returns:		Boolean
    '
    '		Date:  			August 28, 2015
    '		********************************************************************************
    Public Function DoesParameterExist(ByVal objShape As Object,
                                       ByVal strParName As String) As Boolean

        ' False is also the result when the shape has no IntlShapeSet at all.
        DoesParameterExist = False

        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIntlShapeSet).Count > 0 Then

            Dim objIntlShapeSet = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIntlShapeSet).Item(1)

            For i As Integer = 1 To objIntlShapeSet.NumberOfParameters

                Dim lThisParHandle As Long = objIntlShapeSet.GetParameterAt(i)
                Dim strThisParName = objIntlShapeSet.ParameterName(lThisParHandle)

                ' This is a plain = on strings, which is case-sensitive under the default
                ' Option Compare Binary. A name that differs only in case can be found by
                ' GetParamInShape and still give False here.
                If strThisParName = strParName Then
                    DoesParameterExist = True
                    Exit For
                End If
            Next

        End If

    End Function

#End Region

#Region "Create and Set Parameters in ShapeSet"

    '		********************************************************************************
    '		Function:		SetAngularParamInShape
    '
    '		Description:	Creates a new angular parameter in objShape
    '
    '		Arguments:	    objShape - Shape that will be created
    '                       strParName - Name of the parameter
    '                       dValue - Value of the parameter (optional)
    '                       dExpression - Function that will drive the parameter (optional)
    '
    '		Returns:		Handle of the parameter created or -1
    '
    '		Date:  			August 14, 2015
    '		********************************************************************************
    Public Function SetAngularParamInShape(ByVal objShape As Object, ByVal strParName As String,
                                           Optional ByVal dValue As Double = 0, Optional ByVal dExpression As String = "") As Long

        ' -1 is returned only when no IntlShapeSet could be obtained or added. Every other
        ' path returns a real handle.
        SetAngularParamInShape = -1
        Dim lThisParHandle As Long

        'Check if shapeset exists
        Dim objIntlShapeSet As Object
        ' A missing IntlShapeSet is added before the name search, so the shape gains a set
        ' even when the parameter already exists elsewhere or creation later fails.
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIntlShapeSet).Count = 0 Then
            objIntlShapeSet = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIntlShapeSet).Add
        Else
            objIntlShapeSet = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIntlShapeSet).Item(1)
        End If

        If objIntlShapeSet Is Nothing Then
            Exit Function
        End If

        'Check if parameter exists
        For i As Integer = 1 To objIntlShapeSet.NumberOfParameters

            lThisParHandle = objIntlShapeSet.GetParameterAt(i)
            Dim strThisParName = objIntlShapeSet.ParameterName(lThisParHandle)

            ' Exact, case-sensitive match. An existing parameter is updated in place rather
            ' than duplicated, and its unit type is left as it was, even if it is not angular.
            If strThisParName = strParName Then

                'Expression has preference over value.
                If dExpression <> "" Then
                    ' For an existing parameter, an expression given here means dValue is
                    ' ignored entirely.
                    objIntlShapeSet.ParameterExpression(lThisParHandle) = dExpression
                Else
                    ' dValue is written only when dExpression is empty. With both arguments
                    ' omitted, an existing parameter is set to 0.
                    objIntlShapeSet.ParameterValue(lThisParHandle) = dValue
                End If

                SetAngularParamInShape = lThisParHandle

                Exit Function

            End If
        Next

        'Create parameter
        lThisParHandle = objIntlShapeSet.CreateNewParameter(IronCADCOMInterop.EyeParameterTypes.eyeAngularUnits, strParName, dValue)

        ' A new parameter is always created with dValue first. The expression, when given, is
        ' then set over that starting value.
        If dExpression <> "" Then
            objIntlShapeSet.ParameterExpression(lThisParHandle) = dExpression
        End If

        ' Either the new handle or, through the early exit above, the handle of the existing
        ' parameter is returned.
        SetAngularParamInShape = lThisParHandle

    End Function

    '		********************************************************************************
    '		Function:		SetLengthParamInShape
    '
    '		Description:	Creates a new length parameter in objShape
    '
    '		Arguments:	    objShape - Shape that will be created
    '                       strParName - Name of the parameter
    '                       dValue - Value of the parameter (optional)
    '                       dExpression - Function that will drive the parameter (optional)
    '
    '		Returns:		Handle of the parameter created or -1
    '
    '		Date:  			August 14, 2015
    '		********************************************************************************
    Public Function SetLengthParamInShape(ByVal objShape As Object, ByVal strParName As String,
                                           Optional ByVal dValue As Double = 0, Optional ByVal dExpression As String = "") As Long

        ' Same flow as SetAngularParamInShape, but new parameters are created with length
        ' units. Existing ones keep their own unit type.
        SetLengthParamInShape = -1
        Dim lThisParHandle As Long

        'Check if shapeset exists
        Dim objIntlShapeSet As Object
        ' As above, the IntlShapeSet is added when missing, before the name is searched.
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIntlShapeSet).Count = 0 Then
            objIntlShapeSet = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIntlShapeSet).Add
        Else
            objIntlShapeSet = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIntlShapeSet).Item(1)
        End If

        If objIntlShapeSet Is Nothing Then
            Exit Function
        End If

        'Check if parameter exists
        For i As Integer = 1 To objIntlShapeSet.NumberOfParameters

            lThisParHandle = objIntlShapeSet.GetParameterAt(i)
            Dim strThisParName = objIntlShapeSet.ParameterName(lThisParHandle)

            ' Exact, case-sensitive match. An expression takes precedence over dValue for an
            ' existing parameter.
            If strThisParName = strParName Then

                'Expression has preference over value.
                If dExpression <> "" Then
                    objIntlShapeSet.ParameterExpression(lThisParHandle) = dExpression
                Else
                    objIntlShapeSet.ParameterValue(lThisParHandle) = dValue
                End If

                SetLengthParamInShape = lThisParHandle

                Exit Function

            End If
        Next

        'Create parameter
        lThisParHandle = objIntlShapeSet.CreateNewParameter(IronCADCOMInterop.EyeParameterTypes.eyeLengthUnits, strParName, dValue)

        ' The expression, when given, overrides the dValue used at creation.
        If dExpression <> "" Then
            objIntlShapeSet.ParameterExpression(lThisParHandle) = dExpression
        End If

        SetLengthParamInShape = lThisParHandle


    End Function


    '		********************************************************************************
    '		Function:		SetScalarParamInShape
    '
    '		Description:	Creates a new scalar parameter in objShape
    '
    '		Arguments:	    objShape - Shape that will be created
    '                       strParName - Name of the parameter
    '                       dValue - Value of the parameter (optional)
    '                       dExpression - Function that will drive the parameter (optional)
    '
    '		Returns:		Handle of the parameter created or -1
    '
    '		Date:  			August 14, 2015
    '		********************************************************************************
    Public Function SetScalarParamInShape(ByVal objShape As Object, ByVal strParName As String,
                                           Optional ByVal dValue As Integer = 0, Optional ByVal dExpression As String = "") As Long

        ' Same flow as the angular and length versions, with no units. dValue is an Integer
        ' here, so a fractional starting value cannot be passed and has to go in through
        ' dExpression.
        SetScalarParamInShape = -1
        Dim lThisParHandle As Long

        'Check if shapeset exists
        Dim objIntlShapeSet As Object
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIntlShapeSet).Count = 0 Then
            objIntlShapeSet = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIntlShapeSet).Add
        Else
            objIntlShapeSet = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIntlShapeSet).Item(1)
        End If

        If objIntlShapeSet Is Nothing Then
            Exit Function
        End If

        'Check if parameter exists
        For i As Integer = 1 To objIntlShapeSet.NumberOfParameters

            lThisParHandle = objIntlShapeSet.GetParameterAt(i)
            Dim strThisParName = objIntlShapeSet.ParameterName(lThisParHandle)

            ' Exact, case-sensitive match. An existing parameter keeps its unit type.
            If strThisParName = strParName Then

                'Expression has preference over value.
                If dExpression <> "" Then
                    objIntlShapeSet.ParameterExpression(lThisParHandle) = dExpression
                Else
                    objIntlShapeSet.ParameterValue(lThisParHandle) = dValue
                End If

                SetScalarParamInShape = lThisParHandle

                Exit Function

            End If
        Next

        'Create parameter
        lThisParHandle = objIntlShapeSet.CreateNewParameter(IronCADCOMInterop.EyeParameterTypes.eyeNoUnits, strParName, dValue)

        ' The expression, when given, overrides the Integer value used at creation.
        If dExpression <> "" Then
            objIntlShapeSet.ParameterExpression(lThisParHandle) = dExpression
        End If

        SetScalarParamInShape = lThisParHandle


    End Function

#End Region

#Region "Other functions related to parameters"

    '		********************************************************************************
    '		Function:		GetParamsInShape
    '
    '		Description:	Finds all ShapeSet Parameters for the given shape. 
    '
    '		Arguments:	    pShape - The given shape as an object
    '                       cArrayParam - Reference type ArrayList to store the found parameters.
    '                       bTraverseShapes - Traverse flag used to include or exclude the child shapes
    '		
    '		Returns:		The total number of parameters found.
    '
    '		Date:  			June 29, 2015
    '		********************************************************************************
    Public Function GetParamsInShape(ByVal pShape As Object, ByVal cArrayParam As ArrayList, ByVal bTraverseShapes As Boolean) As Integer

        'Initialize return to 0
        GetParamsInShape = 0

        'Make sure that cArrayParam is not empty and passed by reference.

        If pShape IsNot Nothing Then

            ' The dispatch is by shape type: parts and assemblies have their own walkers, and
            ' any other type is read as a single shape. cArrayParam must not be Nothing,
            ' because every walker calls Add on it. A Nothing shape returns 0 and leaves the
            ' list as it was.
            If pShape.Type = IronCADCOMInterop.EyeShapeTypes.eyePart Then
                ' The returned count is of parameters, while cArrayParam receives one entry
                ' per IntlShapeSet. The two numbers differ whenever a set holds more or fewer
                ' than one parameter.
                GetParamsInShape = GetParamsInPart(pShape, cArrayParam, bTraverseShapes)
            ElseIf pShape.Type = IronCADCOMInterop.EyeShapeTypes.eyeAssembly Then
                GetParamsInShape = GetParamsInAssembly(pShape, cArrayParam, bTraverseShapes)
            Else
                ' leaf shape
                GetParamsInShape = GetParamsInIntlShape(pShape, cArrayParam, bTraverseShapes)
            End If

        End If

        'Return the param count
        Return GetParamsInShape

    End Function

    '		********************************************************************************
    '		Function:		GetParamsInPart
    '
    '		Description:	Finds all paramters in a given shape ( of type part ) and includes the part's child shapes 
    '
    '		Arguments:	    pShape - This shape to find all parameters
    '                       cArrayParam - Reference type ArrayList to store the found parameters.
    '                       bTraverseTreeShape - Traverse tree shape flag used to include or exclude the tree shape components
    '
    '		Returns:		The total number of parameters found.
    '
    '		Date:  			July 22, 2015
    '		********************************************************************************
    Private Function GetParamsInPart(ByVal pShape As Object, ByVal cArrayParam As ArrayList, ByVal bTraverseTreeShape As Boolean) As Integer

        'Initialize variables
        Dim pShapeSetSC, pShapeSetTS, pShapeChildSC As Object
        ' numParams starts at 0 as the Integer default, so a part with no set and no children
        ' returns 0.
        Dim numParams As Integer

        'First part's native shape
        If pShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIntlShapeSet).Count > 0 Then
            pShapeSetSC = pShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIntlShapeSet).Item(1)

            'Check for the existence of parameters
            If pShapeSetSC.NumberOfParameters > 0 Then
                numParams = pShapeSetSC.NumberOfParameters
                ' Here only sets holding at least one parameter are added. When
                ' bTraverseTreeShape is True, each child in the first tree shape set is then
                ' read through GetParamsInIntlShape, which does not walk any deeper into that
                ' child's own parts.
                cArrayParam.Add(pShapeSetSC)

                'Print them
                printParamsName(pShapeSetSC)
            End If
        End If

        'TreeShape part's child shapes
        If bTraverseTreeShape = True Then

            'Check for the existence of child shapes in comtype eyeTreeShapeSet (which should be only one ).
            If pShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeTreeShapeSet).Count > 0 Then

                'Get the component shapeset object
                pShapeSetTS = pShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeTreeShapeSet).Item(1).Shapes

                'Loop through the found shapes
                For n As Integer = 1 To pShapeSetTS.Count

                    'Get the shape at index.
                    pShapeChildSC = pShapeSetTS.Item(n)

                    'Increment the total number of parameters found
                    numParams += GetParamsInIntlShape(pShapeChildSC, cArrayParam, bTraverseTreeShape)

                Next
            End If
        End If

        'Return 
        Return numParams

    End Function

    '		********************************************************************************
    '		Function:		GetParamsInIntlShape
    '
    '		Description:	Finds all parameters in a given shape ( of leaf type either part or assembly ).
    '
    '		Arguments:	    objIntlShape - This shape to find all parameters
    '                       cArrayParam - Reference type ArrayList to store the found parameters.
    '                       bTraverseTreeShape - Traverse tree shape flag used to include or exclude the tree shape components
    '
    '		Returns:		The total number of parameters found.
    '
    '		Date:  			July 22, 2015
    '		********************************************************************************
    Private Function GetParamsInIntlShape(ByVal objIntlShape As Object, ByVal cArrayParam As ArrayList, ByVal bTraverseTreeShape As Boolean) As Integer

        'Initialize variables
        Dim n As Integer
        Dim numParams As Integer = 0
        Dim pShapeSet As Object

        ' Unlike GetParamsInPart and GetParamsInAssembly, this adds the set even when it has
        ' no parameters. The list can therefore hold empty sets, and it changes the list
        ' positions that CopyParamExpressions pairs by index.
        If objIntlShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIntlShapeSet).Count > 0 Then

            'Check for parameters
            pShapeSet = objIntlShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIntlShapeSet).Item(1) 'Yo me decido por tomar el parametro 1 y no el 0.
            numParams += pShapeSet.NumberOfParameters

            ' The sets are appended in a fixed order: the shape's own set, then the SGD
            ' profile sets, then the IProfile profile sets, then the tree-shape profile sets.
            ' Pairing by position depends on this order.
            cArrayParam.Add(pShapeSet)
            printParamsName(pShapeSet)

        End If

        'Checks for parameters in its tree shape
        If bTraverseTreeShape = True Then

            Dim pChildSet, pChildShape As Object

            'Checks for parameters within the profiles of the SGD set
            If objIntlShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeSGDSet).Count > 0 Then

                ' SGD components are indexed from 1 to Count. Each component's Profile shape
                ' is read for its first IntlShapeSet.
                For n = 1 To objIntlShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeSGDSet).Count

                    pChildSet = objIntlShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeSGDSet).Item(n)
                    ' Profile is used without a Nothing check, so every SGD component reached
                    ' here must carry a profile.
                    pChildShape = pChildSet.Profile

                    If pChildShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIntlShapeSet).Count > 0 Then
                        pShapeSet = pChildShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIntlShapeSet).Item(1)

                        numParams += pShapeSet.NumberOfParameters

                        cArrayParam.Add(pShapeSet)
                        printParamsName(pShapeSet)

                    End If

                Next

            End If

            'Checks for parameters within the profiles of the IProfile set
            'Yo tengo una duda con esto, los imp profile me parecen que los trae como link no??
            If objIntlShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIProfileSet).Count > 0 Then

                ' IProfile components are read exactly like the SGD ones, one profile per
                ' component.
                For n = 1 To objIntlShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIProfileSet).Count

                    pChildSet = objIntlShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIProfileSet).Item(n)
                    ' As with SGD, the profile is used without a Nothing check.
                    pChildShape = pChildSet.Profile

                    If pChildShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIntlShapeSet).Count > 0 Then
                        pShapeSet = pChildShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIntlShapeSet).Item(1)

                        numParams += pShapeSet.NumberOfParameters

                        cArrayParam.Add(pShapeSet)
                        printParamsName(pShapeSet)

                    End If

                Next

            End If

            'Checks for parameters within the profile shapes of the tree shape set
            If objIntlShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeTreeShapeSet).Count > 0 Then

                pChildSet = objIntlShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeTreeShapeSet).Item(1)

                ' Only children of type eyeProfile in the first tree shape set are visited.
                ' Other child shapes in the tree are not read by this function.
                For n = 1 To pChildSet.Shapes(IronCADCOMInterop.EyeShapeTypes.eyeProfile).Count

                    pChildShape = pChildSet.Shapes(IronCADCOMInterop.EyeShapeTypes.eyeProfile).Item(n)

                    If pChildShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIntlShapeSet).Count > 0 Then
                        pShapeSet = pChildShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIntlShapeSet).Item(1)

                        numParams += pShapeSet.NumberOfParameters

                        cArrayParam.Add(pShapeSet)
                        printParamsName(pShapeSet)

                    End If

                Next

            End If

        End If

        'Return number of params
        Return numParams

    End Function

    '		********************************************************************************
    '		Function:		GetParamsInAssembly
    '
    '		Description:	Finds all parameters from a given shape of type assembly.
    '
    '		Arguments:	    pShape - This shape to find all parameters
    '                       cArrayParam - Reference type ArrayList to store the found parameters.
    '                       bTraverseTreeShape - Traverse tree shape flag used to include or exclude the tree shape components
    '
    '		Returns:		The total number of paramters found.
    '
    '		Date:  			July 22, 2015
    '		********************************************************************************
    Private Function GetParamsInAssembly(ByVal pShape As Object, ByVal cArrayParam As ArrayList, ByVal bTraverseTreeShape As Boolean) As Integer

        Dim pShapeSetSC, pShapeSet, pAssemblyTreeShape As Object
        ' lstLinks is local to each call and starts as six empty slots (0 to 5). Nested
        ' assemblies therefore start their own list and do not see link sets recorded at this
        ' level.
        Dim numParams As Integer

        'Declare initial array of links and initial size of 5
        Dim lstLinks(5) As Object

        'Assemblies cannot have Native shape
        If pShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIntlShapeSet).Count > 0 Then

            'Check for the existence of parameters
            pShapeSetSC = pShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeIntlShapeSet).Item(1)
            ' As in GetParamsInPart, an empty set is not added.
            If pShapeSetSC.NumberOfParameters > 0 Then

                numParams = pShapeSetSC.NumberOfParameters

                cArrayParam.Add(pShapeSetSC)
                printParamsName(pShapeSetSC)

            End If
        End If

        'TreeShape, Assembly's child parts.
        If bTraverseTreeShape = True Then

            'Check for the existence of child shapes in comtype eyeShapeSet
            If pShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeSet).Count > 0 Then

                ' Children come from the Shapes of the first eyeShapeSet component only.
                pShapeSet = pShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeSet).Item(1).Shapes

                For n As Integer = 1 To pShapeSet.Count

                    ' Each child is checked against the link collections recorded so far at
                    ' this level, before any of its parameters are read.
                    pAssemblyTreeShape = pShapeSet.Item(n)

                    'Check for links
                    If Not isShapeLinked(pAssemblyTreeShape, lstLinks) Then

                        'Recursive call to the same function if the shape is an assembly
                        If pAssemblyTreeShape.Type = IronCADCOMInterop.EyeShapeTypes.eyeAssembly Then
                            ' Nested assemblies recurse with bTraverseTreeShape passed
                            ' through, and their counts are added to this level's total.
                            numParams += GetParamsInAssembly(pAssemblyTreeShape, cArrayParam, bTraverseTreeShape)
                        Else
                            'Call to the part function
                            numParams += GetParamsInPart(pAssemblyTreeShape, cArrayParam, bTraverseTreeShape)
                        End If
                    End If

                Next
            End If
        End If

        'Return number of params
        Return numParams

    End Function

    '		********************************************************************************
    '		Function:		isShapeLinked
    '
    '		Description:	Checks whether a given shape has been already linked
    '
    '		Arguments:	    objShape - Shape to verify
    '                       objLinks - Array of shapes linked
    '
    '		Returns:		True - if the shape has been already linked
    '                       False - Otherwise 
    '
    '		Date:  			July 22, 2015
    '		********************************************************************************
    Private Function isShapeLinked(ByVal objShape As Object, ByRef objLinks() As Object) As Boolean

        ' A shape whose Links(True) result is Nothing or empty is never reported as linked,
        ' and nothing is recorded for it.
        Dim objLinkedShapes As Object = objShape.Links(True)
        Dim index As Long = 0
        If Not objLinkedShapes Is Nothing Then

            If objLinkedShapes.Count > 0 Then

                ' The loop walks the recorded collections until it reaches the first empty
                ' slot. Slot order is the order in which first copies were met.
                While Not objLinks(index) Is Nothing

                    For i As Long = 1 To objLinks(index).Count

                        'Check for Name and SystemName
                        If objLinks(index).Item(i).Name = objShape.Name And objLinks(index).Item(i).SystemName = objShape.SystemName Then
                            ' A match needs both Name and SystemName equal, so a shape that
                            ' only shares the name is not treated as a copy.
                            Return True
                        End If

                    Next

                    index += 1

                    'Verify that the array size is enough, otherwise add size into the array.
                    If index >= (UBound(objLinks)) Then
                        ' The array grows by five slots and keeps its entries. Because
                        ' objLinks is ByRef, the caller's array is replaced. For example, with
                        ' slots 0 to 5, reaching index 5 resizes it to slots 0 to 10, so
                        ' objLinks(index) stays valid for the loop test and the store below.
                        ReDim Preserve objLinks(index + 5)
                    End If

                End While

                'Assign objLinkedShapes to the last element in list
                'THIS will mark this Link set as already used and its elements are no longer returned by
                'the Links method
                objLinks(index) = objLinkedShapes

            End If
        End If

        ' The first copy met returns False even though its link collection was just recorded,
        ' so that copy is walked. Later copies whose Name and SystemName appear in the
        ' recorded collection return True and are skipped.
        Return False

    End Function

    '		********************************************************************************
    '		Subroutine:		printParamsName
    '
    '		Description:	Placeholder for printing the ShapeSet Parameters of the given
    ' 					    parameter set; it prints nothing at present.
    '
    '		Arguments:	    pParamSC - list of parameters
    '		
    '		Returns:		Nothing
    '
    '		Date:  			June 29, 2015
    '		********************************************************************************
    Private Sub printParamsName(ByVal pParamSC As Object)

        'Initilization of variables
        Dim numParameters As Long = 0

    End Sub

#End Region

#Region "Copy and print Parameter Expressions"

    ''' <summary>
    ''' Source and destination sets are paired by their position in the two lists, so both
    ''' shapes must produce the same structure in the same order for the pairs to line up.
    ''' </summary>
    Public Sub CopyParamExpressions(ByVal objSource As Object, ByVal objDest As Object)

        Dim arrSourceParam As New ArrayList
        Dim arrDestParam As New ArrayList

        GetParamsInShape(objSource, arrSourceParam, True)
        GetParamsInShape(objDest, arrDestParam, True)

        For i As Integer = 0 To arrSourceParam.Count - 1

            Dim objSourceParam As Object = arrSourceParam(i)
            ' The destination must yield at least as many sets as the source. Otherwise this
            ' index raises an ArgumentOutOfRangeException.
            Dim objDestParam As Object = arrDestParam(i)

            For iParam As Integer = 1 To objSourceParam.NumberOfParameters

                ' The source handle is applied directly to the destination set, so parameters
                ' are matched by handle rather than by name.
                Dim lThisParHandle As Long = objSourceParam.GetParameterAt(iParam)
                Dim strParamName As String = objSourceParam.ParameterName(lThisParHandle)
                Dim strParamExpr As String = objSourceParam.ParameterExpression(lThisParHandle)

                ' Only non-empty expressions are copied. Parameters that hold a plain value
                ' keep the destination's own value.
                If strParamExpr <> "" Then
                    objDestParam.ParameterExpression(lThisParHandle) = strParamExpr
                End If

            Next

        Next

    End Sub

    ''' <summary>
    ''' Output goes through Debug.Print, so it appears only in builds where DEBUG is defined.
    ''' </summary>
    Public Sub PrintParamExpressions(ByVal objSource As Object)

        Dim arrSourceParam As New ArrayList
        Dim arrDestParam As New ArrayList

        ' The collection walks tree shapes, so expressions from profiles and from parts in
        ' sub-assemblies are printed too. Linked copies after the first are left out.
        GetParamsInShape(objSource, arrSourceParam, True)

        For i As Integer = 0 To arrSourceParam.Count - 1

            Dim objSourceParam As Object = arrSourceParam(i)

            For iParam As Integer = 1 To objSourceParam.NumberOfParameters

                Dim lThisParHandle As Long = objSourceParam.GetParameterAt(iParam)
                Dim strParamName As String = objSourceParam.ParameterName(lThisParHandle)
                Dim strParamExpr As String = objSourceParam.ParameterExpression(lThisParHandle)

                If strParamExpr <> "" Then
                    Debug.Print(strParamExpr)
                End If

            Next

        Next

    End Sub

#End Region

End Module
