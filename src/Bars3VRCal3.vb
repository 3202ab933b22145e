' Builds and solves the banded equations of a time-stepping dynamic analysis of bar structures.
' CoeffMatrix forms one element's stiffness and mass in local axes and rotates them with Trans.
' CmatSet builds damping from the skyline stiffness and mass arrays RKmatb and RMmatb, whose
' columns are located through Idiag. BandWidth2 and BandWidth3 measure the band size from the node
' numbering of elements, springs and dampers. AccelInit finds starting accelerations by solving
' with the mass matrix; AccelCalc advances one step by moving damping and predicted stiffness
' forces into TfD, solving, and copying the result into Accel2. All methods share the class
' fields, so Idiag, the matrices and the step vectors must be filled before the solvers run.
Partial Public Class Bars3VRCal3

#Region "Module-Level Variable Declarations"
    Dim SwK As System.IO.StreamWriter

    Dim KindTime As Integer
    Dim KVibOff As Integer

    Dim Mband As Integer 'Bandwidth
    Dim NbTime As Integer

    Dim NumEff As Integer, NumEff0 As Integer
    Dim Beta As Single, Cmax As Single, Crate As Single
    Dim DeltaMax As Single, DeltaMaxb As Single
    Dim RKmax As Single, RMmax As Single
    Dim Idiag() As Integer, Idiag0() As Integer
    ''' <summary>
    ''' A nonzero KAccSet(I) stops AccelCalc from overwriting Accel2(I). KCLvib(1..NLvib) lists the
    ''' equations whose accelerations are imposed through RestCond.
    ''' </summary>
    Dim KAccSet() As Integer, KcheckP() As Integer, KCLvib() As Integer
    Dim KDispMax(6) As Integer, KDispSet() As Integer
    Dim KEfmax(10) As Integer, KEfmin(10) As Integer, KFLvibMax(6) As Integer
    Dim KPfmax(10) As Integer, KPfmin(10) As Integer
    Dim Kcomp() As Integer, KRcomp() As Integer
    Dim Lcomp() As Integer, Lr() As Integer
    Dim NvarP() As Integer

    ''' <summary>
    ''' Arrays ending in 1 hold the state at the start of a step and feed the predictor, while
    ''' AccelCalc writes the new accelerations into Accel2.
    ''' </summary>
    Dim Accel0() As Single, Accel1() As Single, Accel2() As Single
    Dim Cmatb() As Single, CosXBar(,) As Single, CosZBar(,) As Single
    Dim Disp0() As Single, Disp1() As Single, Disp2() As Single
    Dim DispMax(6) As Single, EForce() As Single, Efb() As Single
    Dim Ek(,) As Single, Ekb(,) As Single, Em(,) As Single, Emb(,) As Single
    Dim Fdirect(,) As Single, FdirOut(,) As Single, FLoadVib(,) As Single, FLoadVibI(,) As Single, FLoadVibX(,) As Single
    Dim FLvibMax(6) As Single
    Dim RKmatb() As Single, RlenBar() As Double, RMmatb() As Single
    Dim TDispMax(6) As Single, TFLvibMax(6) As Single
    ''' <summary>
    ''' TfD is the right-hand side handed to Solver1 and Solver2, and it is read back as the
    ''' solution afterwards.
    ''' </summary>
    Dim Tfmax(10) As Single, Tfmin(10) As Single, TfD() As Double, TfS() As Single
    Dim Tk() As Double
    Dim Trans(,) As Single
    Dim Vel0() As Single, Vel1() As Single, Vel2() As Single
    Dim Zfmax(10) As Single, Zfmin(10) As Single
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub AccelCalc(ByVal mh As Integer)
        Dim I As Integer, J As Integer, K As Integer, Kend As Integer
        Dim Sum As Double, Dpred As Double, Coef As Double, Acc As Double

        If KindVEqua = 1 Then
            Coef = 0.5 * DTime
            ' With node dampers only and no discrete dampers, CmatSet fills just the diagonal, so
            ' one term per row is enough.
            If KindDamp = 1 And Ndamp = 0 Then
                For I = 1 To Norder
                    Sum = Cmatb(Idiag(I)) * (Vel1(I) + Coef * Accel1(I))
                    TfD(I) = TfD(I) - Sum
                Next I
            Else
                For I = 1 To Norder
                    Sum = 0.0
                    ' Walks the stored column of I. Example: Idiag(3)=5 and Idiag(4)=8 give
                    ' K=6,7,8, which map to rows J=2,3,4 of column 4.
                    For K = Idiag(I - 1) + 1 To Idiag(I)
                        J = I - (Idiag(I) - K)
                        Sum = Sum + Cmatb(K) * (Vel1(J) + Coef * Accel1(J))
                    Next K
                    If I < Norder Then
                        Kend = I + mh - 1
                        If Kend > Norder Then
                            Kend = Norder
                        End If
                        ' Adds the symmetric entries (I,K) for K>I, taken from column K. Example:
                        ' I=2, K=4 gives J=8-4+2=6, and it counts only because 6 > Idiag(3)=5,
                        ' meaning row 2 lies inside column 4's height.
                        For K = I + 1 To Kend
                            J = Idiag(K) - K + I
                            If J > Idiag(K - 1) Then
                                Sum = Sum + Cmatb(J) * (Vel1(K) + Coef * Accel1(K))
                            End If
                        Next K
                    End If
                    TfD(I) = TfD(I) - Sum
                Next I
            End If
        End If

        ' Predicted displacement d + dt*v + (0.5-Beta)*dt^2*a, using the previous step's values.
        Coef = (0.5 - Beta) * DTime * DTime
        For I = 1 To Norder
            Sum = 0.0
            For K = Idiag(I - 1) + 1 To Idiag(I)
                J = I - (Idiag(I) - K)
                Dpred = Disp1(J) + DTime * Vel1(J) + Coef * Accel1(J)
                Sum = Sum + RKmatb(K) * Dpred
            Next K
            If I < Norder Then
                Kend = I + mh - 1
                If Kend > Norder Then
                    Kend = Norder
                End If
                For K = I + 1 To Kend
                    J = Idiag(K) - K + I
                    If J > Idiag(K - 1) Then
                        Dpred = Disp1(K) + DTime * Vel1(K) + Coef * Accel1(K)
                        Sum = Sum + RKmatb(J) * Dpred
                    End If
                Next K
            End If
            TfD(I) = TfD(I) - Sum
        Next I

        TKmatSet()

        ' Imposed accelerations from Accel2 are passed to RestCond before solving, and only while
        ' KVibOff is 0.
        If KindLvib = 1 And KVibOff = 0 Then
            For I = 1 To NLvib
                K = KCLvib(I)
                Acc = Accel2(K)
                RestCond(K, Mband, Norder, CSng(Acc))
            Next I
        End If

        Solver1(Norder)
        Solver2(Mband, Norder)

        ' Equations flagged in KAccSet keep their prescribed Accel2 value instead of the solved
        ' one.
        For I = 1 To Norder
            If KAccSet(I) = 0 Then
                Accel2(I) = CSng(TfD(I))
            End If
        Next I
    End Sub

    ''' <summary>
    ''' Starting accelerations: Tk receives the NumEff skyline mass entries, and the system is
    ''' solved with the loads already in TfD. Unlike AccelCalc, every equation is overwritten,
    ''' including ones flagged in KAccSet.
    ''' </summary>
    Private Sub AccelInit(ByVal mh As Integer)
        Dim I As Integer

        For I = 1 To NumEff
            Tk(I) = RMmatb(I)
        Next I

        Solver1(Norder)
        Solver2(mh, Norder)

        For I = 1 To Norder
            Accel2(I) = CSng(TfD(I))
        Next I
    End Sub

    ''' <summary>
    ''' Band size for a fixed Ndim equations per node: the largest node-number gap kcbuf across any
    ''' element, spring or damper, plus one, times Ndim.
    ''' </summary>
    Private Sub BandWidth2(ByRef mb As Integer, ByVal kcbuf() As Integer)
        Dim I As Integer, J As Integer, K As Integer, Ndif As Integer, K1 As Integer, K2 As Integer
        Dim Nmax As Integer = 0

        For J = 1 To Nelem
            I = NNelem(J, 1)
            K = NNelem(J, 2)
            Ndif = Math.Abs(kcbuf(I) - kcbuf(K))
            If Ndif > Nmax Then
                Nmax = Ndif
            End If
        Next J

        If Nspring > 0 Then
            For K = 1 To Nspring
                K1 = KPspring(K, 1)
                K2 = KPspring(K, 2)
                ' A second node of 0 marks a spring or damper with one end only, and it is skipped
                ' because it couples no pair of nodes.
                If K2 > 0 Then
                    Ndif = Math.Abs(kcbuf(K1) - kcbuf(K2))
                    If Ndif > Nmax Then
                        Nmax = Ndif
                    End If
                End If
            Next K
        End If

        If Ndamp > 0 Then
            For I = 1 To Ndamp
                K2 = KPdamp(I, 2)
                If K2 > 0 Then
                    K2 = kcbuf(K2)
                    K1 = kcbuf(KPdamp(I, 1))
                    Ndif = Math.Abs(K1 - K2)
                    If Ndif > Nmax Then
                        Nmax = Ndif
                    End If
                End If
            Next I
        End If

        ' Example: Ndim=3 and a largest gap of 2 give mb=3*(2+1)=9.
        mb = Ndim * (Nmax + 1)
    End Sub

    ''' <summary>
    ''' Band size when nodes carry different numbers of equations: for each connection, nvarb is
    ''' summed over every node number from the lower end to the higher end inclusive, and the
    ''' largest sum is kept. Example: ends numbered 3 and 5 with nvarb 6, 3, 6 give 15.
    ''' </summary>
    Private Sub BandWidth3(ByRef mb As Integer, ByVal kcbuf() As Integer, ByVal nvarb() As Integer)
        Dim I As Integer, J As Integer, K As Integer, Nsum As Integer
        Dim Kmin As Integer, Kmax As Integer, L As Integer, K1 As Integer, K2 As Integer
        Dim Kswap As Integer
        Dim Mmax As Integer = 0

        For J = 1 To Nelem
            I = NNelem(J, 1)
            K = NNelem(J, 2)
            Kmin = kcbuf(I)
            Kmax = kcbuf(K)
            If Kmin > Kmax Then
                Kswap = Kmin
                Kmin = Kmax
                Kmax = Kswap
            End If
            Nsum = 0
            For L = Kmin To Kmax
                Nsum = Nsum + nvarb(L)
            Next L
            If Nsum > Mmax Then
                Mmax = Nsum
            End If
        Next J

        If Nspring > 0 Then
            For K = 1 To Nspring
                K1 = KPspring(K, 1)
                K2 = KPspring(K, 2)
                If K2 > 0 Then
                    Kmin = kcbuf(K1)
                    Kmax = kcbuf(K2)
                    If Kmin > Kmax Then
                        Kswap = Kmin
                        Kmin = Kmax
                        Kmax = Kswap
                    End If
                    Nsum = 0
                    For L = Kmin To Kmax
                        Nsum = Nsum + nvarb(L)
                    Next L
                    If Nsum > Mmax Then
                        Mmax = Nsum
                    End If
                End If
            Next K
        End If

        If Ndamp > 0 Then
            For I = 1 To Ndamp
                Kmax = KPdamp(I, 2)
                If Kmax > 0 Then
                    Kmax = kcbuf(Kmax)
                    Kmin = kcbuf(KPdamp(I, 1))
                    If Kmin > Kmax Then
                        Kswap = Kmin
                        Kmin = Kmax
                        Kmax = Kswap
                    End If
                    Nsum = 0
                    For L = Kmin To Kmax
                        Nsum = Nsum + nvarb(L)
                    Next L
                    If Nsum > Mmax Then
                        Mmax = Nsum
                    End If
                End If
            Next I
        End If

        mb = Mmax
    End Sub

    Private Sub CmatSet()
        ' ReDim clears Cmatb to zero, so any entry the branches below do not set stays zero.
        ReDim Cmatb(NumEff)
        Dim I As Integer, Nc As Integer, K As Integer

        If KindDamp = 0 Then
            For I = 1 To NumEff
                ' Rayleigh damping C = CoeffM*M + CoeffK*K, entry by entry, which works because
                ' all three arrays share the Idiag layout.
                Cmatb(I) = CoeffM * RMmatb(I) + CoeffK * RKmatb(I)
            Next I
        Else
            ' Nc counts only nodes with Nodemb(I) > 0, so Cmatrix is read in that node order. Each
            ' value goes on the diagonal of equation Lcomp(I).
            Nc = 0
            For I = 1 To Nall
                If Nodemb(I) > 0 Then
                    Nc = Nc + 1
                    K = Lcomp(I)
                    Cmatb(Idiag(K)) = Cmatrix(Nc)
                End If
            Next I
        End If

        ' DampSet runs after the base damping is in place.
        If Ndamp > 0 Then
            DampSet()
        End If
    End Sub

    ''' <summary>
    ''' Forms the stiffness Ek and consistent mass Em for element ie from its material row and
    ''' length. Only the listed nonzero entries are written, so every other entry keeps what the
    ''' array held before.
    ''' </summary>
    Private Sub CoeffMatrix(ByVal istage As Integer, ByVal ie As Integer)
        Dim I As Integer, J As Integer, K As Integer
        Dim Mat As Integer = NumMat(ie)
        Dim Area As Single, Cf1 As Single, Cf2 As Single, Cf3 As Single, Cf4 As Single, Cf5 As Single
        Dim Cf6 As Single, Cf7 As Single, Cf8 As Single, Cf9 As Single, Cf10 As Single, Rmass As Single, Rjt As Single
        Dim Emod As Single = DataMat(Mat, 1)
        Dim Gmod As Single, Rgyr As Single, Riy As Single, Riz As Single, Rlen As Single, Rlen2 As Single, Rlen3 As Single
        Dim Poisson As Single = DataMat(Mat, 2)
        Area = DataMat(Mat, 4)
        Riy = DataMat(Mat, 5)
        Riz = DataMat(Mat, 6)
        Rjt = DataMat(Mat, 7)
        ' Shear modulus from Young's modulus and Poisson's ratio, E/(2(1+nu)).
        Gmod = Emod / (2 * (1 + Poisson))
        Dim Rou As Single = RouMat(Mat)
        Rlen = CSng(RlenBar(ie))
        Rlen2 = Rlen * Rlen
        Rlen3 = Rlen * Rlen2
        Cf1 = Emod * Area / Rlen
        Dim SumK As Single, SumM As Single

        Select Case Ntype
            ' Axial bar: only the axial local freedoms 1 and 4 get stiffness. Example: E*A/L =
            ' 200*1/2 gives Cf1=100.
            Case 1
                Ek(1, 1) = Cf1
                Ek(1, 4) = -Cf1
                Ek(4, 1) = -Cf1
                Ek(4, 4) = Cf1
            ' Space beam with 12 freedoms: axial, two bending planes using Iz and Iy, and torsion
            ' using G*J/L.
            Case 2
                Cf2 = 12 * Emod * Riz / Rlen3
                Cf3 = 6 * Emod * Riz / Rlen2
                Cf4 = 12 * Emod * Riy / Rlen3
                Cf5 = 6 * Emod * Riy / Rlen2
                Cf6 = Gmod * Rjt / Rlen
                Cf7 = 4 * Emod * Riy / Rlen
                Cf8 = 4 * Emod * Riz / Rlen
                Ek(1, 1) = Cf1
                Ek(1, 7) = -Cf1
                Ek(7, 1) = -Cf1
                Ek(2, 2) = Cf2
                Ek(2, 6) = Cf3
                Ek(6, 2) = Cf3
                Ek(2, 8) = -Cf2
                Ek(8, 2) = -Cf2
                Ek(2, 12) = Cf3
                Ek(12, 2) = Cf3
                Ek(3, 3) = Cf4
                Ek(3, 5) = -Cf5
                Ek(5, 3) = -Cf5
                Ek(3, 9) = -Cf4
                Ek(9, 3) = -Cf4
                Ek(3, 11) = -Cf5
                Ek(11, 3) = -Cf5
                Ek(4, 4) = Cf6
                Ek(4, 10) = -Cf6
                Ek(10, 4) = -Cf6
                Ek(5, 5) = Cf7
                Ek(5, 9) = Cf5
                Ek(9, 5) = Cf5
                Ek(5, 11) = CSng(0.5 * Cf7)
                Ek(11, 5) = CSng(0.5 * Cf7)
                Ek(6, 6) = Cf8
                Ek(6, 8) = -Cf3
                Ek(8, 6) = -Cf3
                Ek(6, 12) = CSng(0.5 * Cf8)
                Ek(12, 6) = CSng(0.5 * Cf8)
                Ek(7, 7) = Cf1
                Ek(8, 8) = Cf2
                Ek(8, 12) = -Cf3
                Ek(12, 8) = -Cf3
                Ek(9, 9) = Cf4
                Ek(9, 11) = Cf5
                Ek(11, 9) = Cf5
                Ek(10, 10) = Cf6
                Ek(11, 11) = Cf7
                Ek(12, 12) = Cf8
        End Select

        ' Ekb = Ek*Trans. It is kept after this method, and when istage is not 0, Ek also stays in
        ' local axes.
        For I = 1 To Nvar
            For J = 1 To Nvar
                SumK = 0.0F
                For K = 1 To Nvar
                    SumK = SumK + Ek(I, K) * Trans(K, J)
                Next K
                Ekb(I, J) = SumK
            Next J
        Next I

        ' Only stage 0 rotates the stiffness to global axes, Ek = Trans^T*Ekb.
        If istage = 0 Then
            For I = 1 To Nvar
                For J = 1 To Nvar
                    SumK = 0.0F
                    For K = 1 To Nvar
                        SumK = SumK + Trans(K, I) * Ekb(K, J)
                    Next K
                    Ek(I, J) = SumK
                Next J
            Next I
        End If

        Rmass = Rou * Area * Rlen
        ' For a bar of mass m, each direction gets m/3 on the diagonal and m/6 coupling the two
        ' ends. Example: m=6 gives 2 and 1.
        Cf1 = Rmass / 3
        Cf2 = CSng(0.5 * Cf1)

        Select Case Ntype
            Case 1
                Em(1, 1) = Cf1
                Em(1, 4) = Cf2
                Em(2, 2) = Cf1
                Em(2, 5) = Cf2
                Em(3, 3) = Cf1
                Em(3, 6) = Cf2
                Em(4, 1) = Cf2
                Em(4, 4) = Cf1
                Em(5, 2) = Cf2
                Em(5, 5) = Cf1
                Em(6, 3) = Cf2
                Em(6, 6) = Cf1
            Case 2
                Cf3 = 13 * Rmass / 35
                Cf4 = 11 * Rmass * Rlen / 210
                Cf5 = 9 * Rmass / 70
                Cf6 = 13 * Rmass * Rlen / 420
                ' Rgyr is (Iy+Iz)/A, so the torsional terms use m*Rgyr/3 and half that between the
                ' ends.
                Rgyr = (Riy + Riz) / Area
                Cf7 = Rmass * Rgyr / 3
                Cf8 = CSng(0.5 * Cf7)
                Cf9 = Rmass * Rlen2 / 105
                Cf10 = Rmass * Rlen2 / 140
                Em(1, 1) = Cf1
                Em(1, 7) = Cf2
                Em(7, 1) = Cf2
                Em(2, 2) = Cf3
                Em(2, 6) = Cf4
                Em(6, 2) = Cf4
                Em(2, 8) = Cf5
                Em(8, 2) = Cf5
                Em(2, 12) = -Cf6
                Em(12, 2) = -Cf6
                Em(3, 3) = Cf3
                Em(3, 5) = -Cf4
                Em(5, 3) = -Cf4
                Em(3, 9) = Cf5
                Em(9, 3) = Cf5
                Em(3, 11) = Cf6
                Em(11, 3) = Cf6
                Em(4, 4) = Cf7
                Em(4, 10) = Cf8
                Em(10, 4) = Cf8
                Em(5, 5) = Cf9
                Em(5, 9) = -Cf6
                Em(9, 5) = -Cf6
                Em(5, 11) = -Cf10
                Em(11, 5) = -Cf10
                Em(6, 6) = Cf9
                Em(6, 8) = Cf6
                Em(8, 6) = Cf6
                Em(6, 12) = -Cf10
                Em(12, 6) = -Cf10
                Em(7, 7) = Cf1
                Em(8, 8) = Cf3
                Em(8, 12) = -Cf4
                Em(12, 8) = -Cf4
                Em(9, 9) = Cf3
                Em(9, 11) = Cf4
                Em(11, 9) = Cf4
                Em(10, 10) = Cf7
                Em(11, 11) = Cf9
                Em(12, 12) = Cf9
        End Select

        ' The mass matrix is always rotated to global axes, Em = Trans^T*Em*Trans, with Emb
        ' holding the intermediate product.
        For I = 1 To Nvar
            For J = 1 To Nvar
                SumM = 0.0F
                For K = 1 To Nvar
                    SumM = SumM + Em(I, K) * Trans(K, J)
                Next K
                Emb(I, J) = SumM
            Next J
        Next I

        For I = 1 To Nvar
            For J = 1 To Nvar
                SumM = 0.0F
                For K = 1 To Nvar
                    SumM = SumM + Trans(K, I) * Emb(K, J)
                Next K
                Em(I, J) = SumM
            Next J
        Next I
    End Sub

End Class
