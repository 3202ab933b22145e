' Builds the per-element matrices for a 12-entry-per-element bar and beam model, and computes
' element geometry. The stiffness builders fill the shared arrays Ek and Ekb from DataMat, RouMat
' and RlenBar. CoeffMatrixSK also fills Em and Emb with mass terms. Each builder multiplies by the
' shared Trans matrix to move results out of member axes, so Trans and RlenBar must already hold
' values for the element. CosCalc supplies RlenBar and the direction cosines that such a
' transformation is built from, and ConvResult writes one iteration's convergence line to SwK.
Option Strict Off
Option Explicit On

Imports System.IO
Partial Public Class Bars3VRCal3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills Ek with the stiffness of element ie and Em with its mass, choosing terms by
    ''' KindElem(ie). Types 3 and 4 are blended toward the fixed-fixed terms by the weight Crate.
    ''' Only the listed entries are written, so any other entry of Ek or Em keeps its previous
    ''' value; the caller must clear them first. Em is always transformed with Trans. Ek is
    ''' transformed fully only when istage is 0.
    ''' </summary>
    Private Sub CoeffMatrixSK(ByVal istage As Integer, ByVal ie As Integer)

        Dim i, j, k, ntyp, nmat As Integer
        Dim crate6, eym, rouy, xnum1, xnum2, xnum3 As Single
        Dim ainiS, rmiyp, ainid, rmiyd As Single
        Dim eyy, rovk, rovm, xnuyx, gxy, gxz, aiyy, aiyz, aizz, aiyp, rlenx As Single
        Dim xkei, xkej, xkek, xkel, xkem, xken As Single
        Dim xkep, xkeq, xkem2, xkeh1, xkeh2, xmek, omek2 As Single
        Dim rlen2, rlen3 As Single
        Dim ainiI, rmizp, xnpyI As Single
        Dim xnmiz, xnmiy, xnpyJ, ainiJ As Single
        Dim bm1, bm2, bm3, bm4 As Single
        Dim crate1 As Single
        Dim xsum As Single

        ' crate1 is the weight left on the reduced (type 3/4) terms once Crate goes to the
        ' fixed-fixed terms; the two weights always sum to 1.
        crate1 = CType(1.0 - Crate, Single)

        ntyp = KindElem(ie)
        nmat = NumMat(ie)
        ' DataMat column 1 is the elastic modulus and column 2 is Poisson's ratio. Column 4 scales
        ' the axial stiffness and the mass. Columns 5 and 6 scale bending about the two member
        ' axes, and column 7 scales torsion.
        eym = DataMat(nmat, 1)
        xnuyx = DataMat(nmat, 2)
        gxy = DataMat(nmat, 3)
        aiyy = DataMat(nmat, 4)
        aiyz = DataMat(nmat, 5)
        aizz = DataMat(nmat, 6)
        aiyp = DataMat(nmat, 7)
        ' Shear modulus from E and Poisson's ratio, G = E/(2(1+ν)). For example, E = 210000 and ν
        ' = 0.3 give about 80769.
        eyy = eym / (2.0F * (1.0F + xnuyx))
        rovk = RouMat(nmat)
        rlenx = CType(RlenBar(ie), Single)
        rlen2 = rlenx * rlenx
        rlen3 = rlen2 * rlenx

        xkei = eym * aiyy / rlenx
        xkej = eyy * aiyp / rlenx

        ' Type 2 gets the 12, 6 and 4 coefficients of a beam fixed at both ends. Every other type
        ' gets 3, 3 and 3, the coefficients of a beam with one end free to rotate.
        If (ntyp = 2) Then
            xkek = 12.0F * eym * aizz / rlen3
            xkel = 6.0F * eym * aizz / rlen2
            xkem = 12.0F * eym * aiyz / rlen3
            xken = 6.0F * eym * aiyz / rlen2
            xkep = 4.0F * eym * aiyz / rlenx
            xkeq = 4.0F * eym * aizz / rlenx
        Else
            xkek = 3.0F * eym * aizz / rlen3
            xkel = 3.0F * eym * aizz / rlen2
            xkem = 3.0F * eym * aiyz / rlen3
            xken = 3.0F * eym * aiyz / rlen2
            xkep = 3.0F * eym * aiyz / rlenx
            xkeq = 3.0F * eym * aizz / rlenx
        End If

        '   バネ要素の場合は、ここで特殊
        Ek(1, 1) = xkei
        ' The axial pair (entries 1 and 7) is written for every type. A type 1 element gets
        ' nothing else, since the Select below has no Case 1.
        Ek(1, 7) = -xkei
        Ek(7, 1) = -xkei
        Ek(7, 7) = xkei
        ' The signs and positions follow the usual beam ordering of three translations and three
        ' rotations per node. Bending in one plane couples 2/6/8/12 and bending in the other
        ' couples 3/5/9/11 with opposite sign on the moment terms.
        Select Case ntyp
            Case 2
                Ek(2, 2) = xkek
                Ek(2, 6) = xkel
                Ek(6, 2) = xkel
                Ek(2, 8) = -xkek
                Ek(8, 2) = -xkek
                Ek(2, 12) = xkel
                Ek(12, 2) = xkel
                Ek(3, 3) = xkem
                Ek(3, 5) = -xken
                Ek(5, 3) = -xken
                Ek(3, 9) = -xkem
                Ek(9, 3) = -xkem
                Ek(3, 11) = -xken
                Ek(11, 3) = -xken
                Ek(4, 4) = xkej
                Ek(4, 10) = -xkej
                Ek(10, 4) = -xkej
                Ek(5, 5) = xkep
                Ek(5, 9) = xken
                Ek(9, 5) = xken
                Ek(5, 11) = 0.5F * xkep
                Ek(11, 5) = 0.5F * xkep
                Ek(6, 6) = xkeq
                Ek(6, 8) = -xkel
                Ek(8, 6) = -xkel
                Ek(6, 12) = 0.5F * xkeq
                Ek(12, 6) = 0.5F * xkeq

                Ek(8, 8) = xkek
                Ek(8, 12) = -xkel
                Ek(12, 8) = -xkel
                Ek(9, 9) = xkem
                Ek(9, 11) = xken
                Ek(11, 9) = xken
                Ek(10, 10) = xkej
                Ek(11, 11) = xkep
                Ek(12, 12) = xkeq
            ' Rows and columns 5 and 6 and the torsion entries 4 and 10 are left unset here. Only
            ' the rotations at the second node (11, 12) carry bending stiffness.
            Case 3
                Ek(2, 2) = xkek
                Ek(2, 8) = -xkek
                Ek(2, 12) = xkel
                Ek(3, 3) = xkem
                Ek(3, 9) = -xkem
                Ek(3, 11) = -xken
                Ek(8, 2) = -xkek
                Ek(8, 8) = xkek
                Ek(8, 12) = -xkel
                Ek(9, 3) = -xkem
                Ek(9, 9) = xkem
                Ek(9, 11) = xken
                Ek(11, 3) = -xken
                Ek(11, 9) = xken
                Ek(11, 11) = xkep
                Ek(12, 2) = xkel
                Ek(12, 8) = -xkel
                Ek(12, 12) = xkeq
            ' This mirrors Case 3. Rotations at the first node (5, 6) carry the bending terms,
            ' while 11, 12 and torsion are left unset.
            Case 4
                Ek(2, 2) = xkek
                Ek(2, 6) = xkel
                Ek(2, 8) = -xkek
                Ek(3, 3) = xkem
                Ek(3, 5) = -xken
                Ek(3, 9) = -xkem
                Ek(5, 3) = -xken
                Ek(5, 5) = xkep
                Ek(5, 9) = xken
                Ek(6, 2) = xkel
                Ek(6, 6) = xkeq
                Ek(6, 8) = -xkel
                Ek(8, 2) = -xkek
                Ek(8, 6) = -xkel
                Ek(8, 8) = xkek
                Ek(9, 3) = -xkem
                Ek(9, 5) = xken
                Ek(9, 9) = xkem
        End Select
        '   梁要素の場合
        If (ntyp > 2) Then
            ' The fixed-fixed constants are recomputed so each entry becomes crate1·reduced +
            ' Crate·fixed. With Crate = 0.25 and type 3, Ek(2,2) = 0.75·3EI/L³ + 0.25·12EI/L³ =
            ' 4.5EI/L³.
            xkek = 12.0F * eym * aizz / rlen3
            xkel = 6.0F * eym * aizz / rlen2
            xkem = 12.0F * eym * aiyz / rlen3
            xken = 6.0F * eym * aiyz / rlen2
            xkep = 4.0F * eym * aiyz / rlenx
            xkeq = 4.0F * eym * aizz / rlenx
            Ek(2, 2) = crate1 * Ek(2, 2) + Crate * xkek
            Ek(2, 6) = crate1 * Ek(2, 6) + Crate * xkel
            Ek(6, 2) = Ek(2, 6)
            Ek(2, 8) = crate1 * Ek(2, 8) - Crate * xkek
            Ek(8, 2) = Ek(2, 8)
            Ek(2, 12) = crate1 * Ek(2, 12) + Crate * xkel
            Ek(12, 2) = Ek(2, 12)
            Ek(3, 3) = crate1 * Ek(3, 3) + Crate * xkem
            Ek(3, 5) = crate1 * Ek(3, 5) - Crate * xken
            Ek(5, 3) = Ek(3, 5)
            Ek(3, 9) = crate1 * Ek(3, 9) - Crate * xkem
            Ek(9, 3) = Ek(3, 9)
            Ek(3, 11) = crate1 * Ek(3, 11) - Crate * xken
            Ek(11, 3) = Ek(3, 11)
            ' The reduced types carry no torsion, so torsion is Crate times the full value. Crate
            ' = 0 leaves the element with no torsional stiffness.
            Ek(4, 4) = Crate * xkej
            Ek(4, 10) = -Crate * xkej
            Ek(10, 4) = Ek(4, 10)

            Ek(5, 5) = crate1 * Ek(5, 5) + Crate * xkep
            Ek(5, 9) = crate1 * Ek(5, 9) + Crate * xken
            Ek(9, 5) = Ek(5, 9)
            ' Neither reduced case writes (5,11) or (6,12), so (5,11) is set from Crate alone.
            ' (6,12) still adds crate1 times whatever Ek(6,12) held on entry.
            Ek(5, 11) = CType(Crate * 0.5 * xkep, Single)
            Ek(11, 5) = Ek(5, 11)
            Ek(6, 6) = crate1 * Ek(6, 6) + Crate * xkeq
            Ek(6, 8) = crate1 * Ek(6, 8) - Crate * xkel
            Ek(8, 6) = Ek(6, 8)
            Ek(6, 12) = CType(crate1 * Ek(6, 12) + Crate * 0.5 * xkeq, Single)
            Ek(12, 6) = Ek(6, 12)
            Ek(8, 8) = crate1 * Ek(8, 8) + Crate * xkek
            Ek(8, 12) = crate1 * Ek(8, 12) - Crate * xkel
            Ek(12, 8) = Ek(8, 12)
            Ek(9, 9) = crate1 * Ek(9, 9) + Crate * xkem
            Ek(9, 11) = crate1 * Ek(9, 11) + Crate * xken
            Ek(11, 9) = Ek(9, 11)
            Ek(10, 10) = Crate * xkej
            Ek(11, 11) = crate1 * Ek(11, 11) + Crate * xkep
            Ek(12, 12) = crate1 * Ek(12, 12) + Crate * xkeq
        End If

        ' Ekb = Ek·Trans. Each entry sums Nvar products, and the running sum is reset per entry.
        xnum1 = 0.0F
        For i = 1 To Nvar
            For j = 1 To Nvar
                xnum1 = 0.0F
                For k = 1 To Nvar
                    xnum1 = xnum1 + Ek(i, k) * Trans(k, j)
                Next k
                Ekb(i, j) = xnum1
            Next j
        Next i
        ' With istage 0, Ek is replaced by Transᵀ·Ekb, giving Transᵀ·K·Trans. Otherwise Ek stays
        ' in member axes and only Ekb carries Trans.
        If (istage = 0) Then
            For i = 1 To Nvar
                For j = 1 To Nvar
                    xnum1 = 0.0F
                    For k = 1 To Nvar
                        xnum1 = xnum1 + Trans(k, i) * Ekb(k, j)
                    Next k
                    Ek(i, j) = xnum1
                Next j
            Next i
        End If

        ' xsum is density × the column-4 property × length, the quantity every mass entry scales.
        ' xmek and omek2 are its third and sixth; for example, xsum = 6 gives 2 and 1.
        xsum = rovk * aiyy * rlenx
        xmek = xsum / 3.0F
        omek2 = 0.5F * xmek

        Em(1, 1) = xmek
        Em(1, 7) = omek2
        Em(7, 1) = omek2
        Em(7, 7) = xmek

        Select Case ntyp
            ' A type 1 element gets the same 1/3 and 1/6 pattern on the two transverse directions.
            ' No rotational mass is added for this type.
            Case 1
                Em(2, 2) = xmek
                Em(2, 8) = omek2
                Em(3, 3) = xmek
                Em(3, 9) = omek2
                Em(8, 2) = omek2
                Em(8, 8) = xmek
                Em(9, 3) = omek2
                Em(9, 9) = xmek

            Case 2
                ' These are the standard consistent beam-mass fractions 13/35, 11L/210, 9/70,
                ' 13L/420, L²/105 and L²/140 of xsum.
                xnmiy = 13.0F * xsum / 35.0F
                xnmiz = 11.0F * xsum * rlenx / 210.0F
                xnpyI = 9.0F * xsum / 70.0F
                xnpyJ = 13.0F * xsum * rlenx / 420.0F
                ' Torsional inertia uses (aiyz + aizz)/aiyy as a squared radius, giving xsum·r²/3
                ' on the diagonal and half that off it.
                ainiS = aiyz + aizz
                rmiyp = ainiS / aiyy
                ainid = xsum * rmiyp / 3.0F
                rmiyd = 0.5F * ainid
                ainiI = xsum * rlen2 / 105.0F
                ainiJ = xsum * rlen2 / 140.0F

                Em(2, 2) = xnmiy
                Em(2, 6) = xnmiz
                Em(6, 2) = xnmiz
                Em(2, 8) = xnpyI
                Em(8, 2) = xnpyI
                Em(2, 12) = -xnpyJ
                Em(12, 2) = -xnpyJ
                Em(3, 3) = xnmiy
                Em(3, 5) = -xnmiz
                Em(5, 3) = -xnmiz
                Em(3, 9) = xnpyI
                Em(9, 3) = xnpyI
                Em(3, 11) = xnpyJ
                Em(11, 3) = xnpyJ
                Em(4, 4) = ainid
                Em(4, 10) = rmiyd
                Em(10, 4) = rmiyd
                Em(5, 5) = ainiI
                Em(5, 9) = -xnpyJ
                Em(9, 5) = -xnpyJ
                Em(5, 11) = -ainiJ
                Em(11, 5) = -ainiJ
                Em(6, 6) = ainiI
                Em(6, 8) = xnpyJ
                Em(8, 6) = xnpyJ
                Em(6, 12) = -ainiJ
                Em(12, 6) = -ainiJ
                Em(8, 8) = xnmiy
                Em(8, 12) = -xnmiz
                Em(12, 8) = -xnmiz
                Em(9, 9) = xnmiy
                Em(9, 11) = xnmiz
                Em(11, 9) = xnmiz
                Em(10, 10) = ainid
                Em(11, 11) = ainiI
                Em(12, 12) = ainiI

            ' These mass fractions (1/5, 2/15, L/20, 8/15, 7L/60, L²/30) match the Case 3
            ' stiffness layout. Only the second node's rotations 11 and 12 receive mass.
            Case 3
                Em(2, 2) = xsum / 5.0F
                Em(2, 8) = 2.0F * xsum / 15.0F
                Em(2, 12) = -xsum * rlenx / 20.0F
                Em(3, 3) = Em(2, 2)
                Em(3, 9) = Em(2, 8)
                Em(3, 11) = -Em(2, 12)
                Em(8, 8) = 8.0F * xsum / 15.0F
                Em(8, 12) = -7.0F * xsum * rlenx / 60.0F
                Em(9, 9) = Em(8, 8)
                Em(9, 11) = -Em(8, 12)
                Em(11, 11) = xsum * rlen2 / 30.0F
                Em(12, 12) = Em(11, 11)
                Em(8, 2) = Em(2, 8)
                Em(9, 3) = Em(3, 9)
                Em(11, 3) = Em(3, 11)
                Em(11, 9) = Em(9, 11)
                Em(12, 2) = Em(2, 12)
                Em(12, 8) = Em(8, 12)

            ' This is the mirror of Case 3. The 8/15 diagonal and rotational mass move to the
            ' first node (5, 6), and entries 11 and 12 stay unset.
            Case 4
                Em(2, 2) = 8.0F * xsum / 15.0F
                Em(2, 6) = 7.0F * xsum * rlenx / 60.0F
                Em(2, 8) = 2.0F * xsum / 15.0F
                Em(3, 3) = Em(2, 2)
                Em(3, 5) = -Em(2, 6)
                Em(3, 9) = Em(2, 8)
                Em(5, 5) = xsum * rlen2 / 30.0F
                Em(5, 9) = -xsum * rlenx / 20.0F
                Em(6, 6) = Em(5, 5)
                Em(6, 8) = -Em(5, 9)
                Em(8, 8) = xsum / 5.0F
                Em(9, 9) = Em(8, 8)
                Em(5, 3) = Em(3, 5)
                Em(6, 2) = Em(2, 6)
                Em(8, 2) = Em(2, 8)
                Em(8, 6) = Em(6, 8)
                Em(9, 3) = Em(3, 9)
                Em(9, 5) = Em(5, 9)
        End Select

        '   梁要素の場合
        If (ntyp > 2) Then
            ' The same Crate blend as the stiffness is applied here. The reduced mass terms are
            ' mixed with the fixed-fixed consistent terms computed above.
            xnmiy = 13.0F * xsum / 35.0F
            xnmiz = 11.0F * xsum * rlenx / 210.0F
            xnpyI = 9.0F * xsum / 70.0F
            xnpyJ = 13.0F * xsum * rlenx / 420.0F
            ainiS = aiyz + aizz

            rmiyp = ainiS / aiyy
            ainid = xsum * rmiyp / 3.0F
            rmiyd = 0.5F * ainid
            ainiI = xsum * rlen2 / 105.0F
            ainiJ = xsum * rlen2 / 140.0F

            Em(2, 2) = crate1 * Em(2, 2) + Crate * xnmiy
            Em(2, 6) = crate1 * Em(2, 6) + Crate * xnmiz
            Em(6, 2) = Em(2, 6)
            Em(2, 8) = crate1 * Em(2, 8) + Crate * xnpyI
            Em(8, 2) = Em(2, 8)
            Em(2, 12) = crate1 * Em(2, 12) - Crate * xnpyJ
            Em(12, 2) = Em(2, 12)
            Em(3, 3) = crate1 * Em(3, 3) + Crate * xnmiy
            Em(3, 5) = crate1 * Em(3, 5) - Crate * xnmiz
            Em(5, 3) = Em(3, 5)
            Em(3, 9) = crate1 * Em(3, 9) + Crate * xnpyI
            Em(9, 3) = Em(3, 9)
            Em(3, 11) = crate1 * Em(3, 11) + Crate * xnpyJ
            Em(11, 3) = Em(3, 11)
            ' The reduced cases set no torsion and no (5,11) or (6,12) mass, so these entries come
            ' from Crate alone.
            Em(4, 4) = Crate * ainid
            Em(4, 10) = Crate * rmiyd
            Em(10, 4) = Em(4, 10)
            Em(5, 5) = crate1 * Em(5, 5) + Crate * ainiI
            Em(5, 9) = crate1 * Em(5, 9) - Crate * xnpyJ
            Em(9, 5) = Em(5, 9)
            Em(5, 11) = -Crate * ainiJ
            Em(11, 5) = Em(5, 11)
            Em(6, 6) = crate1 * Em(6, 6) + Crate * ainiI
            Em(6, 8) = crate1 * Em(6, 8) + Crate * xnpyJ
            Em(8, 6) = Em(6, 8)
            Em(6, 12) = -Crate * ainiJ
            Em(12, 6) = Em(6, 12)
            Em(8, 8) = crate1 * Em(8, 8) + Crate * xnmiy
            Em(8, 12) = crate1 * Em(8, 12) - Crate * xnmiz
            Em(12, 8) = Em(8, 12)
            Em(9, 9) = crate1 * Em(9, 9) + Crate * xnmiy
            Em(9, 11) = crate1 * Em(9, 11) + Crate * xnmiz
            Em(11, 9) = Em(9, 11)
            Em(10, 10) = Crate * ainid
            Em(11, 11) = crate1 * Em(11, 11) + Crate * ainiI
            Em(12, 12) = crate1 * Em(12, 12) + Crate * ainiI
        End If


        ' Unlike Ek, the mass is always taken to global axes, as Transᵀ·Em·Trans via Emb, whatever
        ' istage is.
        For i = 1 To Nvar
            For j = 1 To Nvar
                xnum2 = 0.0F
                For k = 1 To Nvar
                    xnum2 = xnum2 + Em(i, k) * Trans(k, j)
                Next k
                Emb(i, j) = xnum2
            Next j
        Next i

        For i = 1 To Nvar
            For j = 1 To Nvar
                xnum2 = 0.0F
                For k = 1 To Nvar
                    xnum2 = xnum2 + Trans(k, i) * Emb(k, j)
                Next k
                Em(i, j) = xnum2
            Next j
        Next i

    End Sub

    ''' <summary>
    ''' Fills Ek with stiffness only, and no mass. The element type comes from the class-wide Ntype
    ''' instead of KindElem, and there is no Crate blending. As in the other builders, unwritten
    ''' entries keep their old values. The Trans product and the istage rule are the same as in
    ''' CoeffMatrixSK.
    ''' </summary>
    Private Sub CoeffMatrix2(ByVal istage As Integer, ByVal ie As Integer)

        Dim i, j, k, nmat As Integer
        Dim xnum3 As Single
        Dim eym, xnuyx, gxy, anis, rovk, rlen2, rlen3 As Single
        Dim aiyy, aiyz, aizz, aiyp, eyy, rlenx As Single
        Dim xkei, xkej, xkek, xkel, xkem, xken, xkep, xkeq As Single

        nmat = NumMat(ie)
        eym = DataMat(nmat, 1)
        xnuyx = DataMat(nmat, 2)
        gxy = DataMat(nmat, 3)
        aiyy = DataMat(nmat, 4)
        aiyz = DataMat(nmat, 5)
        aizz = DataMat(nmat, 6)
        aiyp = DataMat(nmat, 7)
        eyy = eym / (2.0F * (1.0F + xnuyx))
        rlenx = CType(RlenBar(ie), Single)
        rlen2 = rlenx * rlenx
        rlen3 = rlen2 * rlenx

        xkei = eym * aiyy / rlenx
        Select Case Ntype
            ' The axial pair sits at indices 1 and 4 here, not 1 and 7, a layout with three
            ' entries per node.
            Case 1  'NTYPE=1
                Ek(1, 1) = xkei
                Ek(1, 4) = -xkei
                Ek(4, 1) = -xkei
                Ek(4, 4) = xkei

            Case 2  'NTYPE=2
                xkek = 12.0F * eym * aizz / rlen3
                xkel = 6.0F * eym * aizz / rlen2
                xkem = 12.0F * eym * aiyz / rlen3
                xken = 6.0F * eym * aiyz / rlen2
                xkej = eyy * aiyp / rlenx
                xkep = 4.0F * eym * aiyz / rlenx
                xkeq = 4.0F * eym * aizz / rlenx

                Ek(1, 1) = xkei
                Ek(1, 7) = -xkei
                Ek(7, 1) = -xkei
                Ek(2, 2) = xkek
                Ek(2, 6) = xkel
                Ek(6, 2) = xkel
                Ek(2, 8) = -xkek
                Ek(8, 2) = -xkek
                Ek(2, 12) = xkel
                Ek(12, 2) = xkel
                Ek(3, 3) = xkem
                Ek(3, 5) = -xken
                Ek(5, 3) = -xken
                Ek(3, 9) = -xkem
                Ek(9, 3) = -xkem
                Ek(3, 11) = -xken
                Ek(11, 3) = -xken
                Ek(4, 4) = xkej
                Ek(4, 10) = -xkej
                Ek(10, 4) = -xkej
                Ek(5, 5) = xkep
                Ek(5, 9) = xken
                Ek(9, 5) = xken
                Ek(5, 11) = 0.5F * xkep
                Ek(11, 5) = 0.5F * xkep
                Ek(6, 6) = xkeq
                Ek(6, 8) = -xkel
                Ek(8, 6) = -xkel
                Ek(6, 12) = 0.5F * xkeq
                Ek(12, 6) = 0.5F * xkeq
                Ek(7, 7) = xkei
                Ek(8, 8) = xkek
                Ek(8, 12) = -xkel
                Ek(12, 8) = -xkel
                Ek(9, 9) = xkem
                Ek(9, 11) = xken
                Ek(11, 9) = xken
                Ek(10, 10) = xkej
                Ek(11, 11) = xkep
                Ek(12, 12) = xkeq
            ' Any other Ntype writes nothing, so the transformation below runs on whatever Ek
            ' already holds.
            Case Else
        End Select
        xnum3 = 0.0F
        For i = 1 To Nvar
            For j = 1 To Nvar
                xnum3 = 0.0F
                For k = 1 To Nvar
                    xnum3 = xnum3 + Ek(i, k) * Trans(k, j)
                Next k
                Ekb(i, j) = xnum3
            Next j
        Next i
        If (istage = 0) Then
            For i = 1 To Nvar
                For j = 1 To Nvar
                    xnum3 = 0.0F
                    For k = 1 To Nvar
                        xnum3 = xnum3 + Trans(k, i) * Ekb(k, j)
                    Next k
                    Ek(i, j) = xnum3
                Next j
            Next i
        End If

    End Sub

    ''' <summary>
    ''' Builds the same element stiffness as CoeffMatrixSK, with the same type selection and Crate
    ''' blend. It stops after the Trans product and does not touch Em or Emb.
    ''' </summary>
    Private Sub CoeffMatrix2SK(ByVal istage As Integer, ByVal ie As Integer)

        Dim i, j, k, ntyp, nmat As Integer
        Dim crate6, eym, rouy, xnum1, xnum2, xnum3 As Single
        Dim rovc, anis, rovk, rovm, xnuyx, gxy, gxz, aiyy, aiyz, aizz As Single
        Dim aiyp, eyy, rlenx As Single
        Dim xkei, xkej, xkek, xkel, xkem, xken, xkep, xkeq As Single
        Dim xkem2, xkeh1, xkeh2, xmek, omek2 As Single
        Dim rlen2, rlen3 As Single
        Dim bm1, bm2, bm3, bm4 As Single
        Dim rovs, anib, rovt, rovu, xnuzx, gyz, pyc, pzc As Single
        Dim xkea, xkeb, xkec, xkee, xkef, xkeg, xkes, xket As Single
        Dim xkeu, xkev, xkew, xmec As Single
        Dim xmed As Single
        Dim crate1 As Single
        Dim xsum As Single

        crate1 = CSng(1.0 - Crate)

        ntyp = KindElem(ie)
        nmat = NumMat(ie)
        eym = DataMat(nmat, 1)
        xnuyx = DataMat(nmat, 2)
        gxy = DataMat(nmat, 3)
        aiyy = DataMat(nmat, 4)
        aiyz = DataMat(nmat, 5)
        aizz = DataMat(nmat, 6)
        aiyp = DataMat(nmat, 7)
        eyy = eym / (2.0F * (1.0F + xnuyx))
        rovk = RouMat(nmat)
        rlenx = CType(RlenBar(ie), Single)
        rlen2 = rlenx * rlenx
        rlen3 = rlen2 * rlenx

        xkei = eym * aiyy / rlenx
        xkej = eyy * aiyp / rlenx

        If (ntyp = 2) Then
            xkek = 12.0F * eym * aizz / rlen3
            xkel = 6.0F * eym * aizz / rlen2
            xkem = 12.0F * eym * aiyz / rlen3
            xken = 6.0F * eym * aiyz / rlen2
            xkep = 4.0F * eym * aiyz / rlenx
            xkeq = 4.0F * eym * aizz / rlenx
        Else
            xkek = 3.0F * eym * aizz / rlen3
            xkel = 3.0F * eym * aizz / rlen2
            xkem = 3.0F * eym * aiyz / rlen3
            xken = 3.0F * eym * aiyz / rlen2
            xkep = 3.0F * eym * aiyz / rlenx
            xkeq = 3.0F * eym * aizz / rlenx
        End If

        '   バネ要素の場合は、ここで特殊
        Ek(1, 1) = xkei
        Ek(1, 7) = -xkei
        Ek(7, 1) = -xkei
        Ek(7, 7) = xkei
        Select Case ntyp
            Case 2
                Ek(2, 2) = xkek
                Ek(2, 6) = xkel
                Ek(6, 2) = xkel
                Ek(2, 8) = -xkek
                Ek(8, 2) = -xkek
                Ek(2, 12) = xkel
                Ek(12, 2) = xkel
                Ek(3, 3) = xkem
                Ek(3, 5) = -xken
                Ek(5, 3) = -xken
                Ek(3, 9) = -xkem
                Ek(9, 3) = -xkem
                Ek(3, 11) = -xken
                Ek(11, 3) = -xken
                Ek(4, 4) = xkej
                Ek(4, 10) = -xkej
                Ek(10, 4) = -xkej
                Ek(5, 5) = xkep
                Ek(5, 9) = xken
                Ek(9, 5) = xken
                Ek(5, 11) = 0.5F * xkep
                Ek(11, 5) = 0.5F * xkep
                Ek(6, 6) = xkeq
                Ek(6, 8) = -xkel
                Ek(8, 6) = -xkel
                Ek(6, 12) = 0.5F * xkeq
                Ek(12, 6) = 0.5F * xkeq

                Ek(8, 8) = xkek
                Ek(8, 12) = -xkel
                Ek(12, 8) = -xkel
                Ek(9, 9) = xkem
                Ek(9, 11) = xken
                Ek(11, 9) = xken
                Ek(10, 10) = xkej
                Ek(11, 11) = xkep
                Ek(12, 12) = xkeq
            Case 3
                Ek(2, 2) = xkek
                Ek(2, 8) = -xkek
                Ek(2, 12) = xkel
                Ek(3, 3) = xkem
                Ek(3, 9) = -xkem
                Ek(3, 11) = -xken
                Ek(8, 2) = -xkek
                Ek(8, 8) = xkek
                Ek(8, 12) = -xkel
                Ek(9, 3) = -xkem
                Ek(9, 9) = xkem
                Ek(9, 11) = xken
                Ek(11, 3) = -xken
                Ek(11, 9) = xken
                Ek(11, 11) = xkep
                Ek(12, 2) = xkel
                Ek(12, 8) = -xkel
                Ek(12, 12) = xkeq
            Case 4
                Ek(2, 2) = xkek
                Ek(2, 6) = xkel
                Ek(2, 8) = -xkek
                Ek(3, 3) = xkem
                Ek(3, 5) = -xken
                Ek(3, 9) = -xkem
                Ek(5, 3) = -xken
                Ek(5, 5) = xkep
                Ek(5, 9) = xken
                Ek(6, 2) = xkel
                Ek(6, 6) = xkeq
                Ek(6, 8) = -xkel
                Ek(8, 2) = -xkek
                Ek(8, 6) = -xkel
                Ek(8, 8) = xkek
                Ek(9, 3) = -xkem
                Ek(9, 5) = xken
                Ek(9, 9) = xkem
        End Select
        '   梁要素の場合
        If (ntyp > 2) Then
            xkek = 12.0F * eym * aizz / rlen3
            xkel = 6.0F * eym * aizz / rlen2
            xkem = 12.0F * eym * aiyz / rlen3
            xken = 6.0F * eym * aiyz / rlen2
            xkep = 4.0F * eym * aiyz / rlenx
            xkeq = 4.0F * eym * aizz / rlenx
            Ek(2, 2) = crate1 * Ek(2, 2) + Crate * xkek
            Ek(2, 6) = crate1 * Ek(2, 6) + Crate * xkel
            Ek(6, 2) = Ek(2, 6)
            Ek(2, 8) = crate1 * Ek(2, 8) - Crate * xkek
            Ek(8, 2) = Ek(2, 8)
            Ek(2, 12) = crate1 * Ek(2, 12) + Crate * xkel
            Ek(12, 2) = Ek(2, 12)
            Ek(3, 3) = crate1 * Ek(3, 3) + Crate * xkem
            Ek(3, 5) = crate1 * Ek(3, 5) - Crate * xken
            Ek(5, 3) = Ek(3, 5)
            Ek(3, 9) = crate1 * Ek(3, 9) - Crate * xkem
            Ek(9, 3) = Ek(3, 9)
            Ek(3, 11) = crate1 * Ek(3, 11) - Crate * xken
            Ek(11, 3) = Ek(3, 11)
            Ek(4, 4) = Crate * xkej
            Ek(4, 10) = -Crate * xkej
            Ek(10, 4) = Ek(4, 10)

            Ek(5, 5) = crate1 * Ek(5, 5) + Crate * xkep
            Ek(5, 9) = crate1 * Ek(5, 9) + Crate * xken
            Ek(9, 5) = Ek(5, 9)
            Ek(5, 11) = CType(Crate * 0.5 * xkep, Single)
            Ek(11, 5) = Ek(5, 11)
            Ek(6, 6) = crate1 * Ek(6, 6) + Crate * xkeq
            Ek(6, 8) = crate1 * Ek(6, 8) - Crate * xkel
            Ek(8, 6) = Ek(6, 8)
            Ek(6, 12) = CType(crate1 * Ek(6, 12) + Crate * 0.5 * xkeq, Single)
            Ek(12, 6) = Ek(6, 12)
            Ek(8, 8) = crate1 * Ek(8, 8) + Crate * xkek
            Ek(8, 12) = crate1 * Ek(8, 12) - Crate * xkel
            Ek(12, 8) = Ek(8, 12)
            Ek(9, 9) = crate1 * Ek(9, 9) + Crate * xkem
            Ek(9, 11) = crate1 * Ek(9, 11) + Crate * xken
            Ek(11, 9) = Ek(9, 11)
            Ek(10, 10) = Crate * xkej
            Ek(11, 11) = crate1 * Ek(11, 11) + Crate * xkep
            Ek(12, 12) = crate1 * Ek(12, 12) + Crate * xkeq
        End If
        For i = 1 To Nvar
            For j = 1 To Nvar
                xnum3 = 0.0F
                For k = 1 To Nvar
                    xnum3 = xnum3 + Ek(i, k) * Trans(k, j)
                Next k
                Ekb(i, j) = xnum3
            Next j
        Next i
        ' With istage 0, Ek ends as Transᵀ·K·Trans. Otherwise Ek stays in member axes and Ekb
        ' holds K·Trans.
        If (istage = 0) Then
            For i = 1 To Nvar
                For j = 1 To Nvar
                    xnum3 = 0.0F
                    For k = 1 To Nvar
                        xnum3 = xnum3 + Trans(k, i) * Ekb(k, j)
                    Next k
                    Ek(i, j) = xnum3
                Next j
            Next i
        End If

    End Sub

    ''' <summary>
    ''' Appends one block to SwK: a dashed separator, an iteration-count line, and a line with the
    ''' previous and current DeltaMax and their absolute difference. iconv = 0 selects the
    ''' "converged iteration count" label, and any other value selects the plain "iteration count"
    ''' label.
    ''' </summary>
    Private Sub ConvResult(ByVal iconv As Integer, ByVal ik As Integer)
        Dim abc As String
        Dim sline As String
        Dim dd As Single

        sline = "-------------------------------------------------------"
        ' dd is the absolute change between the previous and current maximum displacement. For
        ' example, 0.52 and 0.5 give 0.02.
        dd = System.Math.Abs(DeltaMax - DeltaMaxb)
        SwK.WriteLine(sline)
        If (iconv = 0) Then
            abc = "収束繰返し回数," + Str(ik)
        Else
            abc = "繰返し回数," + Str(ik)
        End If

        SwK.WriteLine(abc)
        ' Str prints a leading space for non-negative values, so the comma-separated fields carry
        ' that space.
        abc = "旧変位、新変位、差," + Str(DeltaMaxb)
        abc = abc + "," + Str(DeltaMax) + "," + Str(dd)
        SwK.WriteLine(abc)

    End Sub

    ''' <summary>
    ''' For every element, takes its two end nodes from NNelem and computes the length into RlenBar.
    ''' It sets CosXBar to the unit vector from the first node to the second, and CosZBar to the
    ''' cross product CosXBar × CosYBar. CosYBar is read, never written, so it must already hold
    ''' each element's second axis.
    ''' </summary>
    Private Sub CosCalc()
        Dim i, j, k, l, m As Integer
        Dim dx(3) As Single
        Dim rl2 As Single

        For i = 1 To Nelem
            k = NNelem(i, 1)
            l = NNelem(i, 2)
            dx(1) = Xdata(l) - Xdata(k)
            dx(2) = Ydata(l) - Ydata(k)
            dx(3) = Zdata(l) - Zdata(k)
            rl2 = 0.0F
            For j = 1 To 3
                rl2 = rl2 + dx(j) * dx(j)
            Next j
            ' Coincident end nodes give a length of 0. The floating-point division below then
            ' yields NaN cosines without raising an error.
            RlenBar(i) = System.Math.Sqrt(rl2)
            For j = 1 To 3
                CosXBar(i, j) = CType(dx(j) / RlenBar(i), Single)
            Next j
            ' Cross-product components are built one at a time, for example z1 = x2·y3 − x3·y2.
            ' With x = (1,0,0) and y = (0,1,0), CosZBar becomes (0,0,1).
            rl2 = CosXBar(i, 2) * CosYBar(i, 3)
            CosZBar(i, 1) = rl2 - CosXBar(i, 3) * CosYBar(i, 2)
            rl2 = CosXBar(i, 3) * CosYBar(i, 1)
            CosZBar(i, 2) = rl2 - CosXBar(i, 1) * CosYBar(i, 3)
            rl2 = CosXBar(i, 1) * CosYBar(i, 2)
            CosZBar(i, 3) = rl2 - CosXBar(i, 2) * CosYBar(i, 1)
        Next i

    End Sub
    ''' <summary>
    ''' Writes into acos(1..3) the unit vector pointing from point aval1 to point aval2. Index 0 of
    ''' each array is not used, so each array needs at least index 3.
    ''' </summary>
    Private Sub CosCalc2(ByVal aval1() As Single, ByVal aval2() As Single, ByRef acos() As Single)

        Dim i As Integer
        Dim dx(3) As Single
        Dim rl2 As Single

        For i = 1 To 3
            dx(i) = aval2(i) - aval1(i)
        Next i
        rl2 = 0.0F
        For i = 1 To 3
            rl2 = rl2 + dx(i) * dx(i)
        Next i
        ' For example, aval1 = (0,0,0) and aval2 = (3,4,0) give length 5 and acos = (0.6, 0.8, 0).
        ' Equal points give length 0 and NaN results.
        rl2 = CSng(System.Math.Sqrt(rl2))
        For i = 1 To 3

            acos(i) = dx(i) / rl2
        Next i
    End Sub

End Class
