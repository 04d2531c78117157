' Works out the extent of a CAD element in millimetres as six points, each the extreme one along a
' single axis. For a part it reads the body's bounding box directly. For an assembly it walks
' every part and sub-assembly, maps each body's eight box corners to global coordinates, and keeps
' the running extremes in the six fields. It then maps those points back through the inverted
' chain of parent-to-child transforms. Callers must call CalculateBoundingBox and check that it
' returned True before reading any property, because the properties only read the fields.
Imports ICAOCommon
Imports interop.ValvaVik

Public Class GetElementBoundingBox
  '----------------------------------------------------------------------------------
  'variables
  Private m_cIZElement As IZElement
  ''' <summary>
  ''' Each field holds a whole point, not a single coordinate. MinXPoint is the point with the
  ''' smallest X and keeps its own Y and Z. During an assembly pass these are running values that
  ''' stay Nothing until the first part has been measured.
  ''' </summary>
  Private m_cPXMin As ICVector4d
  Private m_cPXMax As ICVector4d
  Private m_cPYMin As ICVector4d
  Private m_cPYMax As ICVector4d
  Private m_cPZMin As ICVector4d
  Private m_cPZMax As ICVector4d
  '----------------------------------------------------------------------------------
  'constructors
  '----------------------------------------------------------------------------------
  Public Sub New(ByVal cIZElm As IZElement)
    ' Only the element is stored here. No geometry is read until CalculateBoundingBox runs, so
    ' every point property is Nothing before that.
    m_cIZElement = cIZElm
  End Sub
  '----------------------------------------------------------------------------------
  'Properties
  '----------------------------------------------------------------------------------
  Public ReadOnly Property MinXPoint() As ICVector4d
    Get
      Return m_cPXMin
    End Get
  End Property
  '----------------------------------------------------------------------------------
  Public ReadOnly Property MinYPoint() As ICVector4d
    Get
      Return m_cPYMin
    End Get
  End Property
  '----------------------------------------------------------------------------------
  Public ReadOnly Property MinZPoint() As ICVector4d
    Get
      Return m_cPZMin
    End Get
  End Property
  '----------------------------------------------------------------------------------
  Public ReadOnly Property MaxXPoint() As ICVector4d
    Get
      Return m_cPXMax
    End Get
  End Property
  '----------------------------------------------------------------------------------
  Public ReadOnly Property MaxYPoint() As ICVector4d
    Get
      Return m_cPYMax
    End Get
  End Property
  '----------------------------------------------------------------------------------
  Public ReadOnly Property MaxZPoint() As ICVector4d
    Get
      Return m_cPZMax
    End Get
  End Property
  '----------------------------------------------------------------------------------
  Public ReadOnly Property DistX() As Double
    Get
      ' The extent along X is the X difference between the two X-extreme points, so for the X-min
      ' at X=10 and the X-max at X=250 this gives 240. It throws if the fields are still Nothing,
      ' and the same holds for DistY and DistZ.
      Return (Math.Abs(m_cPXMax.X - m_cPXMin.X))
    End Get
  End Property
  '----------------------------------------------------------------------------------
  Public ReadOnly Property DistY() As Double
    Get
      Return (Math.Abs(m_cPYMax.Y - m_cPYMin.Y))
    End Get
  End Property
  '----------------------------------------------------------------------------------
  Public ReadOnly Property DistZ() As Double
    Get
      Return (Math.Abs(m_cPZMax.Z - m_cPZMin.Z))
    End Get
  End Property
  '----------------------------------------------------------------------------------
  'methods
  '----------------------------------------------------------------------------------
  Public Function CalculateBoundingBox() As Boolean

    ' The result starts as True and turns False only when an exception is caught in either branch.
    ' A failure can therefore leave the fields partly filled.
    Dim bRet As Boolean = True
    ' Only an assembly takes the recursive, transformed path. Every other type is handled as a
    ' single part in the Else branch.
    If m_cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
      Try
        ' The fields are cleared so that calcAssemblyBoundingBox sees Nothing as its previous
        ' extreme on the first part. Without this, a second call would mix in points from the
        ' earlier run.
        m_cPXMin = Nothing
        m_cPYMin = Nothing
        m_cPZMin = Nothing
        m_cPXMax = Nothing
        m_cPYMax = Nothing
        m_cPZMax = Nothing
        ' After this call the six fields hold extremes in global coordinates, already scaled by
        ' 1000. An assembly with no parts leaves them Nothing, and the transforms below then fail
        ' into the Catch block.
        calcAssemblyBoundingBox(m_cIZElement)
        '
        Dim oElementi(1) As IZElement
        Dim oParent As IZElement = Nothing
        ' The array is built from the element upward: index 0 is the element, index 1 is its
        ' parent, and each further slot is the next ancestor.
        oParent = m_cIZElement.GetParent
        oElementi(0) = m_cIZElement
        oElementi(1) = oParent
        ' With no parent the array shrinks to just the element. The loop below then calls
        ' GetParent on Nothing, and the Catch block turns the resulting exception into the end of
        ' the walk.
        If oParent Is Nothing Then ReDim Preserve oElementi(0)
        '
        Do
          Try
            ' Climbing stops either when GetParent returns Nothing or when it throws. Both cases
            ' set oParent to Nothing, which ends the Do loop.
            oParent = oParent.GetParent
          Catch ex As Exception
            oParent = Nothing
          End Try
          ' Each ancestor found is appended, so the last slot is the outermost ancestor that the
          ' matrix chain below starts from.
          If Not oParent Is Nothing Then
            Array. _
              Resize(oElementi, oElementi.Length + 1)
            oElementi(oElementi.Length - 1) = oParent
          End If
        Loop Until oParent Is Nothing
        ' This matrix starts from the inverse of the outermost ancestor's transform to its parent.
        ' The loop then folds in the inverse of each remaining link, from just below the outermost
        ' ancestor down to the element itself. Keep this order, since matrix products do not commute.
        Dim IcMtrxCompGlobalInv As ICMatrix4d = GetICMtrxLocalOfElement(oElementi(oElementi.Length - 1))
        IcMtrxCompGlobalInv.Invert()
        For i = (oElementi.Length - 2) To 0 Step -1
          Dim padre As IZElement = oElementi(i)
          Dim ICMtrxLocalOfElementPadre As ICMatrix4d = GetICMtrxLocalOfElement(padre)
          ICMtrxLocalOfElementPadre.Invert()
          IcMtrxCompGlobalInv.MultiplySelfByMatrix(ICMtrxLocalOfElementPadre)
        Next
        ' The points are in millimetres, so the translation is scaled to match.
        Dim tx As Double, ty As Double, tz As Double
        ' Only the translation part is scaled. The rotation part is unit-free, so scaling it would
        ' distort the points.
        IcMtrxCompGlobalInv.GetTranslation(tx, ty, tz)
        IcMtrxCompGlobalInv.SetTranslation(tx * 1000, ty * 1000, tz * 1000, False)
        ' Each of the six extreme points is mapped through the same composite matrix. Each point
        ' keeps its role as the X, Y or Z extreme, even though the rotation could change which
        ' corner is truly extreme in the new frame.
        m_cPXMin = IcMtrxCompGlobalInv.MultiplyByPoint(m_cPXMin)
        m_cPYMin = IcMtrxCompGlobalInv.MultiplyByPoint(m_cPYMin)
        m_cPZMin = IcMtrxCompGlobalInv.MultiplyByPoint(m_cPZMin)
        m_cPXMax = IcMtrxCompGlobalInv.MultiplyByPoint(m_cPXMax)
        m_cPYMax = IcMtrxCompGlobalInv.MultiplyByPoint(m_cPYMax)
        m_cPZMax = IcMtrxCompGlobalInv.MultiplyByPoint(m_cPZMax)
        '
        Debug.Print(Math.Abs(m_cPXMax.X - m_cPXMin.X))
        Debug.Print(Math.Abs(m_cPYMax.Y - m_cPYMin.Y))
        Debug.Print(Math.Abs(m_cPZMax.Z - m_cPZMin.Z))
      Catch ex As Exception
        ' Any exception from the recursion, the parent walk or the matrix steps ends up here. The
        ' method then reports False.
        bRet = False
      End Try
    Else
      Try
        ' Fresh vectors are created because the Else branch fills them with SetPosition, rather
        ' than assigning points returned from elsewhere.
        m_cPXMin = New ICVector4d
        m_cPYMin = New ICVector4d
        m_cPZMin = New ICVector4d
        m_cPXMax = New ICVector4d
        m_cPYMax = New ICVector4d
        m_cPZMax = New ICVector4d
        '
        Dim Pczp As IZPart = m_cIZElement
        Dim oBody As IZBody = Pczp.GetBody(True)
        ' The code reads this box as six values: min X, min Y, min Z, then max X, max Y, max Z. No
        ' transform is applied, so the box stays in the part's own frame.
        Dim vArr = oBody.GetBoundingBox()
        ' The X-min, Y-min and Z-min points all share the minimum corner. Each max point differs
        ' from it only along its own axis, except the Z-max point.
        m_cPXMin.SetPosition((vArr(0) * 1000), (vArr(1) * 1000), (vArr(2) * 1000))
        m_cPXMax.SetPosition((vArr(3) * 1000), (vArr(1) * 1000), (vArr(2) * 1000))
        m_cPYMin.SetPosition((vArr(0) * 1000), (vArr(1) * 1000), (vArr(2) * 1000))
        m_cPYMax.SetPosition((vArr(0) * 1000), (vArr(4) * 1000), (vArr(2) * 1000))
        m_cPZMin.SetPosition((vArr(0) * 1000), (vArr(1) * 1000), (vArr(2) * 1000))
        ' The Z-max point is the fully opposite corner. For a box of (0,0,0)-(0.1,0.2,0.05) this
        ' gives X-min (0,0,0) and Z-max (100,200,50), so DistX=100, DistY=200 and DistZ=50.
        m_cPZMax.SetPosition((vArr(3) * 1000), (vArr(4) * 1000), (vArr(5) * 1000))
        '
        Debug.Print(Math.Abs(m_cPXMax.X - m_cPXMin.X))
        Debug.Print(Math.Abs(m_cPYMax.Y - m_cPYMin.Y))
        Debug.Print(Math.Abs(m_cPZMax.Z - m_cPZMin.Z))
      Catch ex As Exception
        bRet = False
      End Try
    End If


    ' False means at least one step threw. The fields may then be Nothing or hold only partial
    ' results.
    Return bRet
  End Function
  '----------------------------------------------------------------------------------
  'funzioni private
  '----------------------------------------------------------------------------------
  Private Sub calcAssemblyBoundingBox(ByVal cIZelem As IZElement)
    ' An empty child slot ends this branch quietly instead of throwing.
    If cIZelem Is Nothing Then Exit Sub
    ' Ordinary parts and sheet-metal parts both contribute geometry. Other element types are
    ' ignored unless they are assemblies.
    If cIZelem.Type = eZElementType.Z_ELEMENT_PART Or cIZelem.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
      Dim Pczp As IZPart = cIZelem
      Dim oBody As IZBody = Pczp.GetBody(True)
      Dim vArr = oBody.GetBoundingBox()
      Dim pxMin As New ICVector4d
      Dim pyMin As New ICVector4d
      Dim pzMin As New ICVector4d
      Dim pxMax As New ICVector4d
      Dim pyMax As New ICVector4d
      Dim pzMax As New ICVector4d
      Dim pCorner7 As New ICVector4d
      Dim pCorner8 As New ICVector4d
      '
      Dim px As Double, py As Double, pz As Double

      ' Each corner is handled the same way. The corner goes into the translation slot of the
      ' element's local matrix, that matrix is multiplied by the element's global matrix, and the
      ' translation of the product becomes the corner's position, scaled by 1000.
      Dim ICMtrxGlobalFinal As ICMatrix4d
      Dim ICMtrxGlobal As ICMatrix4d = GetICMtrxGlobalOfElement(cIZelem)
      Dim IcMtrxLocal = GetICMtrxLocalOfElement(cIZelem)
      'pxMin,pyMin,pzMin
      IcMtrxLocal.SetTranslation(vArr(0), vArr(1), vArr(2), False)
      ' IcMtrxLocal is reused for every corner. Each SetTranslation call overwrites the previous
      ' corner before the next product is formed.
      ICMtrxGlobalFinal = IcMtrxLocal.MultiplyByMatrix(ICMtrxGlobal)
      ICMtrxGlobalFinal.GetTranslation(px, py, pz)
      pxMin.SetPosition(px * 1000, py * 1000, pz * 1000)
      'pxMin,pyMax,pzMin
      IcMtrxLocal.SetTranslation(vArr(0), vArr(4), vArr(2), False)
      ICMtrxGlobalFinal = IcMtrxLocal.MultiplyByMatrix(ICMtrxGlobal)
      ICMtrxGlobalFinal.GetTranslation(px, py, pz)
      pyMin.SetPosition(px * 1000, py * 1000, pz * 1000)
      'pxMax,pyMax,pzMin
      IcMtrxLocal.SetTranslation(vArr(3), vArr(4), vArr(2), False)
      ICMtrxGlobalFinal = IcMtrxLocal.MultiplyByMatrix(ICMtrxGlobal)
      ICMtrxGlobalFinal.GetTranslation(px, py, pz)
      pzMin.SetPosition(px * 1000, py * 1000, pz * 1000)
      'pxMax,pyMin,pzMin
      IcMtrxLocal.SetTranslation(vArr(3), vArr(1), vArr(2), False)
      ICMtrxGlobalFinal = IcMtrxLocal.MultiplyByMatrix(ICMtrxGlobal)
      ICMtrxGlobalFinal.GetTranslation(px, py, pz)
      pxMax.SetPosition(px * 1000, py * 1000, pz * 1000)
      'pxMin,pyMin,pzMax
      IcMtrxLocal.SetTranslation(vArr(0), vArr(1), vArr(5), False)
      ICMtrxGlobalFinal = IcMtrxLocal.MultiplyByMatrix(ICMtrxGlobal)
      ICMtrxGlobalFinal.GetTranslation(px, py, pz)
      pyMax.SetPosition(px * 1000, py * 1000, pz * 1000)
      'pxMin,pyMax,pzMax
      IcMtrxLocal.SetTranslation(vArr(0), vArr(4), vArr(5), False)
      ICMtrxGlobalFinal = IcMtrxLocal.MultiplyByMatrix(ICMtrxGlobal)
      ICMtrxGlobalFinal.GetTranslation(px, py, pz)
      pzMax.SetPosition(px * 1000, py * 1000, pz * 1000)
      'pxMax,pyMax,pzMax
      IcMtrxLocal.SetTranslation(vArr(3), vArr(4), vArr(5), False)
      ICMtrxGlobalFinal = IcMtrxLocal.MultiplyByMatrix(ICMtrxGlobal)
      ICMtrxGlobalFinal.GetTranslation(px, py, pz)
      pCorner7.SetPosition(px * 1000, py * 1000, pz * 1000)
      'pxMax,pyMin,pzMax
      IcMtrxLocal.SetTranslation(vArr(3), vArr(1), vArr(5), False)
      ICMtrxGlobalFinal = IcMtrxLocal.MultiplyByMatrix(ICMtrxGlobal)
      ICMtrxGlobalFinal.GetTranslation(px, py, pz)
      pCorner8.SetPosition(px * 1000, py * 1000, pz * 1000)
      '
      m_cPXMin = getMinXPoint(pxMin, pyMin, pzMin, pxMax, pyMax, pzMax, pCorner7, pCorner8, m_cPXMin)
      m_cPXMax = GetMaxXPoint(pxMin, pyMin, pzMin, pxMax, pyMax, pzMax, pCorner7, pCorner8, m_cPXMax)
      m_cPYMin = getMinYPoint(pxMin, pyMin, pzMin, pxMax, pyMax, pzMax, pCorner7, pCorner8, m_cPYMin)
      m_cPYMax = GetMaxYPoint(pxMin, pyMin, pzMin, pxMax, pyMax, pzMax, pCorner7, pCorner8, m_cPYMax)
      m_cPZMin = getMinZPoint(pxMin, pyMin, pzMin, pxMax, pyMax, pzMax, pCorner7, pCorner8, m_cPZMin)
      m_cPZMax = GetMaxZPoint(pxMin, pyMin, pzMin, pxMax, pyMax, pzMax, pCorner7, pCorner8, m_cPZMax)
      '
    ElseIf cIZelem.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
      ' Children are visited depth-first. After each recursive call, the next sibling is fetched
      ' from the parent, so a nested assembly's own child iteration happens before its parent
      ' moves on.
      Dim cIZElemento As IZElement = cIZelem.GetFirstChild
      Do Until cIZElemento Is Nothing
        calcAssemblyBoundingBox(cIZElemento)
        cIZElemento = cIZelem.GetNextChild
      Loop
    End If
  End Sub
  '____________________________________________________________________
  Private Function getMinXPoint(ByVal p1 As ICVector4d, ByVal p2 As ICVector4d, ByVal p3 As ICVector4d, ByVal p4 As ICVector4d, _
  ByVal p5 As ICVector4d, ByVal p6 As ICVector4d, ByVal p7 As ICVector4d, ByVal p8 As ICVector4d, ByVal p9 As ICVector4d) As ICVector4d
    ' The search starts with the first corner and replaces it only on a strictly smaller X. On
    ' ties the earliest point wins, so a previous extreme is kept unless a corner beats it. For
    ' example, with corners at X=5, 3, 3 and a previous X=3, the result is the second corner.
    Dim ret As ICVector4d = p1
    Dim val As Double = p1.X
    If val > p2.X Then
      val = p2.X
      ret = p2
    End If
    If val > p3.X Then
      val = p3.X
      ret = p3
    End If
    If val > p4.X Then
      val = p4.X
      ret = p4
    End If
    If val > p5.X Then
      val = p5.X
      ret = p5
    End If
    If val > p6.X Then
      val = p6.X
      ret = p6
    End If
    If val > p7.X Then
      val = p7.X
      ret = p7
    End If
    If val > p8.X Then
      val = p8.X
      ret = p8
    End If
    ' With no previous extreme, as for the first part, only the eight corners are compared. The
    ' caller then stores the returned point in the field.
    If p9 Is Nothing Then
      m_cPXMin = New ICVector4d
    Else
      If val > p9.X Then
        val = p9.X
        ret = p9
      End If
    End If
    Return ret
  End Function
  '____________________________________________________________________
  Private Function getMinYPoint(ByVal p1 As ICVector4d, ByVal p2 As ICVector4d, ByVal p3 As ICVector4d, ByVal p4 As ICVector4d, _
  ByVal p5 As ICVector4d, ByVal p6 As ICVector4d, ByVal p7 As ICVector4d, ByVal p8 As ICVector4d, ByVal p9 As ICVector4d) As ICVector4d
    Dim ret As ICVector4d = p1
    Dim val As Double = p1.Y
    If val > p2.Y Then
      val = p2.Y
      ret = p2
    End If
    If val > p3.Y Then
      val = p3.Y
      ret = p3
    End If
    If val > p4.Y Then
      val = p4.Y
      ret = p4
    End If
    If val > p5.Y Then
      val = p5.Y
      ret = p5
    End If
    If val > p6.Y Then
      val = p6.Y
      ret = p6
    End If
    If val > p7.Y Then
      val = p7.Y
      ret = p7
    End If
    If val > p8.Y Then
      val = p8.Y
      ret = p8
    End If
    If p9 Is Nothing Then
      m_cPYMin = New ICVector4d
    Else
      If val > p9.Y Then
        val = p9.Y
        ret = p9
      End If
    End If
    Return ret
  End Function
  '____________________________________________________________________
  Private Function getMinZPoint(ByVal p1 As ICVector4d, ByVal p2 As ICVector4d, ByVal p3 As ICVector4d, ByVal p4 As ICVector4d, _
  ByVal p5 As ICVector4d, ByVal p6 As ICVector4d, ByVal p7 As ICVector4d, ByVal p8 As ICVector4d, ByVal p9 As ICVector4d) As ICVector4d
    Dim ret As ICVector4d = p1
    Dim val As Double = p1.Z
    If val > p2.Z Then
      val = p2.Z
      ret = p2
    End If
    If val > p3.Z Then
      val = p3.Z
      ret = p3
    End If
    If val > p4.Z Then
      val = p4.Z
      ret = p4
    End If
    If val > p5.Z Then
      val = p5.Z
      ret = p5
    End If
    If val > p6.Z Then
      val = p6.Z
      ret = p6
    End If
    If val > p7.Z Then
      val = p7.Z
      ret = p7
    End If
    If val > p8.Z Then
      val = p8.Z
      ret = p8
    End If
    If p9 Is Nothing Then
      m_cPZMin = New ICVector4d
    Else
      If val > p9.Z Then
        val = p9.Z
        ret = p9
      End If
    End If
    Return ret
  End Function
  '____________________________________________________________________
  Private Function GetMaxXPoint(ByVal p1 As ICVector4d, ByVal p2 As ICVector4d, ByVal p3 As ICVector4d, ByVal p4 As ICVector4d, _
  ByVal p5 As ICVector4d, ByVal p6 As ICVector4d, ByVal p7 As ICVector4d, ByVal p8 As ICVector4d, ByVal p9 As ICVector4d) As ICVector4d
    ' This mirrors the minimum search with strict greater-than comparisons. The first point
    ' holding the largest X wins, and the Y and Z versions follow the same pattern.
    Dim ret As ICVector4d = p1
    Dim val As Double = p1.X
    If val < p2.X Then
      val = p2.X
      ret = p2
    End If
    If val < p3.X Then
      val = p3.X
      ret = p3
    End If
    If val < p4.X Then
      val = p4.X
      ret = p4
    End If
    If val < p5.X Then
      val = p5.X
      ret = p5
    End If
    If val < p6.X Then
      val = p6.X
      ret = p6
    End If
    If val < p7.X Then
      val = p7.X
      ret = p7
    End If
    If val < p8.X Then
      val = p8.X
      ret = p8
    End If
    If p9 Is Nothing Then
      m_cPXMax = New ICVector4d
    Else
      If val < p9.X Then
        val = p9.X
        ret = p9
      End If
    End If
    Return ret
  End Function
  '____________________________________________________________________
  Private Function GetMaxYPoint(ByVal p1 As ICVector4d, ByVal p2 As ICVector4d, ByVal p3 As ICVector4d, ByVal p4 As ICVector4d, _
  ByVal p5 As ICVector4d, ByVal p6 As ICVector4d, ByVal p7 As ICVector4d, ByVal p8 As ICVector4d, ByVal p9 As ICVector4d) As ICVector4d
    Dim ret As ICVector4d = p1
    Dim val As Double = p1.Y
    If val < p2.Y Then
      val = p2.Y
      ret = p2
    End If
    If val < p3.Y Then
      val = p3.Y
      ret = p3
    End If
    If val < p4.Y Then
      val = p4.Y
      ret = p4
    End If
    If val < p5.Y Then
      val = p5.Y
      ret = p5
    End If
    If val < p6.Y Then
      val = p6.Y
      ret = p6
    End If
    If val < p7.Y Then
      val = p7.Y
      ret = p7
    End If
    If val < p8.Y Then
      val = p8.Y
      ret = p8
    End If
    If p9 Is Nothing Then
      m_cPYMax = New ICVector4d
    Else
      If val < p9.Y Then
        val = p9.Y
        ret = p9
      End If
    End If
    Return ret
  End Function
  '____________________________________________________________________
  Private Function GetMaxZPoint(ByVal p1 As ICVector4d, ByVal p2 As ICVector4d, ByVal p3 As ICVector4d, ByVal p4 As ICVector4d, _
  ByVal p5 As ICVector4d, ByVal p6 As ICVector4d, ByVal p7 As ICVector4d, ByVal p8 As ICVector4d, ByVal p9 As ICVector4d) As ICVector4d
    Dim ret As ICVector4d = p1
    Dim val As Double = p1.Z
    If val < p2.Z Then
      val = p2.Z
      ret = p2
    End If
    If val < p3.Z Then
      val = p3.Z
      ret = p3
    End If
    If val < p4.Z Then
      val = p4.Z
      ret = p4
    End If
    If val < p5.Z Then
      val = p5.Z
      ret = p5
    End If
    If val < p6.Z Then
      val = p6.Z
      ret = p6
    End If
    If val < p7.Z Then
      val = p7.Z
      ret = p7
    End If
    If val < p8.Z Then
      val = p8.Z
      ret = p8
    End If
    If p9 Is Nothing Then
      m_cPZMax = New ICVector4d
    Else
      If val < p9.Z Then
        val = p9.Z
        ret = p9
      End If
    End If
    Return ret
  End Function
  '____________________________________________________________________
  Private Function GetICMtrxGlobalOfElement(ByVal cIZElement As IZElement) As ICMatrix4d
    ' A new matrix is created on each call. Callers can therefore invert it or reset its
    ' translation without touching any other matrix.
    Dim rICMtrx As New ICMatrix4d
    Dim m() As Double = New Double(15) {}
    '
    Dim oSceneElement As IZSceneElement = cIZElement
    ' The element must also be a scene element. Otherwise the implicit cast throws, which surfaces
    ' as a False result from CalculateBoundingBox.
    Dim oZMathMatrix As ZMathMatrix = oSceneElement.GetTransformToGlobal()
    Dim v = oZMathMatrix.Data()
    ' The 16 values are copied in row order, so v(4*r + c) goes to row r, column c. For example,
    ' v(7) goes to row 1, column 3.
    rICMtrx.Value(0, 0) = v(0)
    rICMtrx.Value(0, 1) = v(1)
    rICMtrx.Value(0, 2) = v(2)
    rICMtrx.Value(0, 3) = v(3)
    rICMtrx.Value(1, 0) = v(4)
    rICMtrx.Value(1, 1) = v(5)
    rICMtrx.Value(1, 2) = v(6)
    rICMtrx.Value(1, 3) = v(7)
    rICMtrx.Value(2, 0) = v(8)
    rICMtrx.Value(2, 1) = v(9)
    rICMtrx.Value(2, 2) = v(10)
    rICMtrx.Value(2, 3) = v(11)
    rICMtrx.Value(3, 0) = v(12)
    rICMtrx.Value(3, 1) = v(13)
    rICMtrx.Value(3, 2) = v(14)
    rICMtrx.Value(3, 3) = v(15)
    'restituisce la matrice
    Return rICMtrx
  End Function
  '____________________________________________________________________
  Private Function GetICMtrxLocalOfElement(ByVal cIZElement As IZElement) As ICMatrix4d
    ' This is built the same way as the global version, but it reads the transform to the parent.
    ' That single link is what the inverse chain in CalculateBoundingBox multiplies together, one
    ' level at a time.
    Dim rICMtrx As New ICMatrix4d
    Dim m() As Double = New Double(15) {}
    '
    Dim oSceneElement As IZSceneElement = cIZElement
    ' The element must be a scene element here too. A failed cast throws during the parent walk
    ' and causes CalculateBoundingBox to return False.
    Dim oZMathMatrix As ZMathMatrix = oSceneElement.GetTransformToParent()
    Dim v = oZMathMatrix.Data()
    rICMtrx.Value(0, 0) = v(0)
    rICMtrx.Value(0, 1) = v(1)
    rICMtrx.Value(0, 2) = v(2)
    rICMtrx.Value(0, 3) = v(3)
    rICMtrx.Value(1, 0) = v(4)
    rICMtrx.Value(1, 1) = v(5)
    rICMtrx.Value(1, 2) = v(6)
    rICMtrx.Value(1, 3) = v(7)
    rICMtrx.Value(2, 0) = v(8)
    rICMtrx.Value(2, 1) = v(9)
    rICMtrx.Value(2, 2) = v(10)
    rICMtrx.Value(2, 3) = v(11)
    rICMtrx.Value(3, 0) = v(12)
    rICMtrx.Value(3, 1) = v(13)
    rICMtrx.Value(3, 2) = v(14)
    rICMtrx.Value(3, 3) = v(15)
    'restituisce la matrice
    Return rICMtrx
  End Function
  '____________________________________________________________________
End Class
