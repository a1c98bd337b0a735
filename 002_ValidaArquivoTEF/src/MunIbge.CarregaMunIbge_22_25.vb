Partial Friend Class MunIbge

    ''' <summary>
    ''' Appends the municipality codes for state prefixes 22, 23, 24 and 25 to ArrMunIbge, starting
    ''' at whatever slot ii names on entry. ii is never reset here, so the caller sets the starting
    ''' position. Calling this twice without resetting ii stores the same 798 codes a second time.
    ''' </summary>
    Public Sub CarregaMunIbge_22_25()
        ' First of 224 entries with prefix 22, running here through 2211704. Each entry writes at
        ' ii and then advances it. Keeping that order means ii always names the next free slot,
        ' both between entries and when the method returns.
        ArrMunIbge(ii) = 2200053
        ' The increment comes after the store and never before it, so the first code lands exactly
        ' on the slot that ii names on entry. If ii enters as 0, 2200053 goes to slot 0 and ii
        ' leaves this line as 1. If ii enters as 1598, the code goes to slot 1598 and ii becomes
        ' 1599.
        ii += 1

        ' The list is kept in strictly ascending numeric order with no repeats, grouped by the
        ' two-digit prefix. A new code inserted in its sorted place keeps that layout intact.
        ArrMunIbge(ii) = 2200103
        ' Nothing here grows ArrMunIbge or checks its size. Whatever holds the array must already
        ' have room for every slot from the entry value of ii up to that value plus 797. If a
        ' store lands outside that range, the statement throws before its own increment runs. ii
        ' is then left on the failing slot, and the codes already written stay in place.
        ii += 1

        ArrMunIbge(ii) = 2200202
        ii += 1

        ' Each store and its increment must stay together as a pair. If an increment is dropped,
        ' the next store overwrites this slot, so one code disappears and every later code sits
        ' one slot earlier than the running totals noted at each prefix boundary. If an increment
        ' is duplicated, a slot is left that this method never writes, and it keeps whatever value
        ' it held before the call.
        ArrMunIbge(ii) = 2200251
        ii += 1

        ArrMunIbge(ii) = 2200277
        ii += 1

        ArrMunIbge(ii) = 2200301
        ii += 1

        ArrMunIbge(ii) = 2200400
        ii += 1

        ArrMunIbge(ii) = 2200459
        ii += 1

        ArrMunIbge(ii) = 2200509
        ii += 1

        ' Slots are only ever written, never cleared. A slot past the last one this call reaches
        ' keeps its earlier content. Each of the 798 slots inside the range has its earlier
        ' content replaced. So loading again over a reused region needs no clearing step for those
        ' slots.
        ArrMunIbge(ii) = 2200608
        ii += 1

        ArrMunIbge(ii) = 2200707
        ii += 1

        ArrMunIbge(ii) = 2200806
        ii += 1

        ArrMunIbge(ii) = 2200905
        ii += 1

        ArrMunIbge(ii) = 2200954
        ii += 1

        ArrMunIbge(ii) = 2201002
        ii += 1

        ArrMunIbge(ii) = 2201051
        ii += 1

        ' No code in this method compares a value with the prefix of its block. A literal whose
        ' first two digits did not match its neighbours, such as one starting 23 placed among
        ' these 22 codes, would still be stored and would also break the ascending order.
        ArrMunIbge(ii) = 2201101
        ii += 1

        ArrMunIbge(ii) = 2201150
        ii += 1

        ArrMunIbge(ii) = 2201176
        ii += 1

        ArrMunIbge(ii) = 2201200
        ii += 1

        ArrMunIbge(ii) = 2201309
        ii += 1

        ArrMunIbge(ii) = 2201408
        ii += 1

        ArrMunIbge(ii) = 2201507
        ii += 1

        ArrMunIbge(ii) = 2201556
        ii += 1

        ArrMunIbge(ii) = 2201572
        ii += 1

        ' 2201606 passes the weighted check described further down. Its digits 2,2,0,1,6,0 become
        ' 2,4,0,2,6,0, which total 14, and (10 - 14 mod 10) mod 10 gives 6, the stored final
        ' digit.
        ArrMunIbge(ii) = 2201606
        ii += 1

        ArrMunIbge(ii) = 2201705
        ii += 1

        ArrMunIbge(ii) = 2201739
        ii += 1

        ArrMunIbge(ii) = 2201770
        ii += 1

        ArrMunIbge(ii) = 2201804
        ii += 1

        ArrMunIbge(ii) = 2201903
        ii += 1

        ' The last digit of each code is a check digit, but not every entry here passes the usual
        ' modulo-10 rule with weights 1,2,1,2,1,2. For 2200053, the products of 2,2,0,0,0,5 are
        ' 2,4,0,0,0,10. Their digit sums total 7, giving (10 - 7) mod 10 = 3, which matches. For
        ' this entry, 2,2,0,1,9,1 gives 2,4,0,2,9,2, totalling 19, so the rule gives 1 where the
        ' stored digit is 9. 2201988 and 2202251 fail the same way. The list therefore cannot be
        ' regenerated or replaced by a check-digit test alone, and these values must be kept as
        ' written.
        ArrMunIbge(ii) = 2201919
        ii += 1

        ' The neighbouring 2201929 does pass. Its digits 2,2,0,1,9,2 weigh to 2,4,0,2,9,4, which
        ' total 21, so the rule gives 9, matching the stored digit. Two codes that differ only in
        ' their last few digits can differ in whether the rule holds, so each entry has to be
        ' judged on its own.
        ArrMunIbge(ii) = 2201929
        ii += 1

        ArrMunIbge(ii) = 2201945
        ii += 1

        ArrMunIbge(ii) = 2201960
        ii += 1

        ' For 2201988, the digits 2,2,0,1,9,8 weigh to 2,4,0,2,9,16. The 16 contributes its digit
        ' sum 7, so the total is 24 and the rule gives 6 against the stored 8. A filter built on
        ' that rule alone would drop this code from the list.
        ArrMunIbge(ii) = 2201988
        ii += 1

        ArrMunIbge(ii) = 2202000
        ii += 1

        ArrMunIbge(ii) = 2202026
        ii += 1

        ArrMunIbge(ii) = 2202059
        ii += 1

        ArrMunIbge(ii) = 2202075
        ii += 1

        ArrMunIbge(ii) = 2202083
        ii += 1

        ArrMunIbge(ii) = 2202091
        ii += 1

        ArrMunIbge(ii) = 2202109
        ii += 1

        ArrMunIbge(ii) = 2202117
        ii += 1

        ArrMunIbge(ii) = 2202133
        ii += 1

        ArrMunIbge(ii) = 2202174
        ii += 1

        ArrMunIbge(ii) = 2202208
        ii += 1

        ' For 2202251, the digits 2,2,0,2,2,5 weigh to 2,4,0,4,2,10. The 10 counts as 1, so the
        ' total is 13 and the rule gives 7, while the stored final digit is 1.
        ArrMunIbge(ii) = 2202251
        ii += 1

        ArrMunIbge(ii) = 2202307
        ii += 1

        ArrMunIbge(ii) = 2202406
        ii += 1

        ArrMunIbge(ii) = 2202455
        ii += 1

        ArrMunIbge(ii) = 2202505
        ii += 1

        ArrMunIbge(ii) = 2202539
        ii += 1

        ArrMunIbge(ii) = 2202554
        ii += 1

        ArrMunIbge(ii) = 2202604
        ii += 1

        ArrMunIbge(ii) = 2202653
        ii += 1

        ArrMunIbge(ii) = 2202703
        ii += 1

        ArrMunIbge(ii) = 2202711
        ii += 1

        ArrMunIbge(ii) = 2202729
        ii += 1

        ArrMunIbge(ii) = 2202737
        ii += 1

        ArrMunIbge(ii) = 2202752
        ii += 1

        ' 2202778 shows how a doubled digit above 4 is handled. The sixth digit 7 doubles to 14,
        ' which counts as 5, and the full products 2,4,0,4,7,5 total 22. The rule gives 8, which
        ' matches.
        ArrMunIbge(ii) = 2202778
        ii += 1

        ArrMunIbge(ii) = 2202802
        ii += 1

        ArrMunIbge(ii) = 2202851
        ii += 1

        ArrMunIbge(ii) = 2202901
        ii += 1

        ArrMunIbge(ii) = 2203008
        ii += 1

        ArrMunIbge(ii) = 2203107
        ii += 1

        ArrMunIbge(ii) = 2203206
        ii += 1

        ArrMunIbge(ii) = 2203230
        ii += 1

        ArrMunIbge(ii) = 2203255
        ii += 1

        ArrMunIbge(ii) = 2203271
        ii += 1

        ArrMunIbge(ii) = 2203305
        ii += 1

        ArrMunIbge(ii) = 2203354
        ii += 1

        ArrMunIbge(ii) = 2203404
        ii += 1

        ArrMunIbge(ii) = 2203420
        ii += 1

        ArrMunIbge(ii) = 2203453
        ii += 1

        ArrMunIbge(ii) = 2203503
        ii += 1

        ArrMunIbge(ii) = 2203602
        ii += 1

        ArrMunIbge(ii) = 2203701
        ii += 1

        ArrMunIbge(ii) = 2203750
        ii += 1

        ArrMunIbge(ii) = 2203800
        ii += 1

        ArrMunIbge(ii) = 2203859
        ii += 1

        ArrMunIbge(ii) = 2203909
        ii += 1

        ' The slot each code lands on follows only from how many entries come before it. 2204006
        ' is the 84th code stored, so it goes to the entry value of ii plus 83. With ii entering
        ' as 0, that is slot 83.
        ArrMunIbge(ii) = 2204006
        ii += 1

        ArrMunIbge(ii) = 2204105
        ii += 1

        ArrMunIbge(ii) = 2204154
        ii += 1

        ArrMunIbge(ii) = 2204204
        ii += 1

        ArrMunIbge(ii) = 2204303
        ii += 1

        ArrMunIbge(ii) = 2204352
        ii += 1

        ArrMunIbge(ii) = 2204402
        ii += 1

        ArrMunIbge(ii) = 2204501
        ii += 1

        ArrMunIbge(ii) = 2204550
        ii += 1

        ArrMunIbge(ii) = 2204600
        ii += 1

        ArrMunIbge(ii) = 2204659
        ii += 1

        ArrMunIbge(ii) = 2204709
        ii += 1

        ArrMunIbge(ii) = 2204808
        ii += 1

        ArrMunIbge(ii) = 2204907
        ii += 1

        ArrMunIbge(ii) = 2205003
        ii += 1

        ArrMunIbge(ii) = 2205102
        ii += 1

        ArrMunIbge(ii) = 2205151
        ii += 1

        ArrMunIbge(ii) = 2205201
        ii += 1

        ArrMunIbge(ii) = 2205250
        ii += 1

        ' 2205276 has two doubled digits that reach two figures. 5 × 2 = 10 counts as 1 and 7 × 2
        ' = 14 counts as 5, giving 2,4,0,1,2,5 with a total of 14. The rule gives 6, which
        ' matches.
        ArrMunIbge(ii) = 2205276
        ii += 1

        ArrMunIbge(ii) = 2205300
        ii += 1

        ArrMunIbge(ii) = 2205359
        ii += 1

        ArrMunIbge(ii) = 2205409
        ii += 1

        ArrMunIbge(ii) = 2205458
        ii += 1

        ArrMunIbge(ii) = 2205508
        ii += 1

        ArrMunIbge(ii) = 2205516
        ii += 1

        ArrMunIbge(ii) = 2205524
        ii += 1

        ArrMunIbge(ii) = 2205532
        ii += 1

        ArrMunIbge(ii) = 2205540
        ii += 1

        ArrMunIbge(ii) = 2205557
        ii += 1

        ArrMunIbge(ii) = 2205565
        ii += 1

        ArrMunIbge(ii) = 2205573
        ii += 1

        ArrMunIbge(ii) = 2205581
        ii += 1

        ArrMunIbge(ii) = 2205599
        ii += 1

        ArrMunIbge(ii) = 2205607
        ii += 1

        ArrMunIbge(ii) = 2205706
        ii += 1

        ArrMunIbge(ii) = 2205805
        ii += 1

        ArrMunIbge(ii) = 2205854
        ii += 1

        ArrMunIbge(ii) = 2205904
        ii += 1

        ArrMunIbge(ii) = 2205953
        ii += 1

        ArrMunIbge(ii) = 2206001
        ii += 1

        ArrMunIbge(ii) = 2206050
        ii += 1

        ArrMunIbge(ii) = 2206100
        ii += 1

        ArrMunIbge(ii) = 2206209
        ii += 1

        ArrMunIbge(ii) = 2206308
        ii += 1

        ArrMunIbge(ii) = 2206357
        ii += 1

        ArrMunIbge(ii) = 2206407
        ii += 1

        ArrMunIbge(ii) = 2206506
        ii += 1

        ArrMunIbge(ii) = 2206605
        ii += 1

        ArrMunIbge(ii) = 2206654
        ii += 1

        ArrMunIbge(ii) = 2206670
        ii += 1

        ' In 2206696, 6 × 2 = 12 counts as 3 and 9 × 2 = 18 counts as 9. The products 2,4,0,3,6,9
        ' total 24, so the rule gives 6, the stored digit.
        ArrMunIbge(ii) = 2206696
        ii += 1

        ArrMunIbge(ii) = 2206704
        ii += 1

        ArrMunIbge(ii) = 2206720
        ii += 1

        ArrMunIbge(ii) = 2206753
        ii += 1

        ArrMunIbge(ii) = 2206803
        ii += 1

        ArrMunIbge(ii) = 2206902
        ii += 1

        ArrMunIbge(ii) = 2206951
        ii += 1

        ArrMunIbge(ii) = 2207009
        ii += 1

        ArrMunIbge(ii) = 2207108
        ii += 1

        ArrMunIbge(ii) = 2207207
        ii += 1

        ArrMunIbge(ii) = 2207306
        ii += 1

        ArrMunIbge(ii) = 2207355
        ii += 1

        ArrMunIbge(ii) = 2207405
        ii += 1

        ArrMunIbge(ii) = 2207504
        ii += 1

        ArrMunIbge(ii) = 2207553
        ii += 1

        ArrMunIbge(ii) = 2207603
        ii += 1

        ArrMunIbge(ii) = 2207702
        ii += 1

        ArrMunIbge(ii) = 2207751
        ii += 1

        ArrMunIbge(ii) = 2207777
        ii += 1

        ArrMunIbge(ii) = 2207793
        ii += 1

        ArrMunIbge(ii) = 2207801
        ii += 1

        ArrMunIbge(ii) = 2207850
        ii += 1

        ArrMunIbge(ii) = 2207900
        ii += 1

        ' 2207934 weighs to 2,4,0,5,9,6, with 14 counted as 5, for a total of 26. The rule gives
        ' (10 - 6) mod 10 = 4, which matches.
        ArrMunIbge(ii) = 2207934
        ii += 1

        ArrMunIbge(ii) = 2207959
        ii += 1

        ArrMunIbge(ii) = 2208007
        ii += 1

        ArrMunIbge(ii) = 2208106
        ii += 1

        ArrMunIbge(ii) = 2208205
        ii += 1

        ArrMunIbge(ii) = 2208304
        ii += 1

        ArrMunIbge(ii) = 2208403
        ii += 1

        ArrMunIbge(ii) = 2208502
        ii += 1

        ArrMunIbge(ii) = 2208551
        ii += 1

        ArrMunIbge(ii) = 2208601
        ii += 1

        ArrMunIbge(ii) = 2208650
        ii += 1

        ArrMunIbge(ii) = 2208700
        ii += 1

        ArrMunIbge(ii) = 2208809
        ii += 1

        ArrMunIbge(ii) = 2208858
        ii += 1

        ArrMunIbge(ii) = 2208874
        ii += 1

        ArrMunIbge(ii) = 2208908
        ii += 1

        ArrMunIbge(ii) = 2209005
        ii += 1

        ArrMunIbge(ii) = 2209104
        ii += 1

        ArrMunIbge(ii) = 2209153
        ii += 1

        ArrMunIbge(ii) = 2209203
        ii += 1

        ArrMunIbge(ii) = 2209302
        ii += 1

        ArrMunIbge(ii) = 2209351
        ii += 1

        ' 2209377 weighs to 2,4,0,9,3,5, with 18 counted as 9 and 14 as 5, for a total of 23. The
        ' rule gives 7, which matches.
        ArrMunIbge(ii) = 2209377
        ii += 1

        ArrMunIbge(ii) = 2209401
        ii += 1

        ArrMunIbge(ii) = 2209450
        ii += 1

        ArrMunIbge(ii) = 2209500
        ii += 1

        ArrMunIbge(ii) = 2209559
        ii += 1

        ArrMunIbge(ii) = 2209609
        ii += 1

        ArrMunIbge(ii) = 2209658
        ii += 1

        ArrMunIbge(ii) = 2209708
        ii += 1

        ArrMunIbge(ii) = 2209757
        ii += 1

        ArrMunIbge(ii) = 2209807
        ii += 1

        ArrMunIbge(ii) = 2209856
        ii += 1

        ArrMunIbge(ii) = 2209872
        ii += 1

        ArrMunIbge(ii) = 2209906
        ii += 1

        ArrMunIbge(ii) = 2209955
        ii += 1

        ArrMunIbge(ii) = 2209971
        ii += 1

        ArrMunIbge(ii) = 2210003
        ii += 1

        ArrMunIbge(ii) = 2210052
        ii += 1

        ArrMunIbge(ii) = 2210102
        ii += 1

        ArrMunIbge(ii) = 2210201
        ii += 1

        ArrMunIbge(ii) = 2210300
        ii += 1

        ArrMunIbge(ii) = 2210359
        ii += 1

        ArrMunIbge(ii) = 2210375
        ii += 1

        ArrMunIbge(ii) = 2210383
        ii += 1

        ArrMunIbge(ii) = 2210391
        ii += 1

        ArrMunIbge(ii) = 2210409
        ii += 1

        ArrMunIbge(ii) = 2210508
        ii += 1

        ArrMunIbge(ii) = 2210607
        ii += 1

        ArrMunIbge(ii) = 2210623
        ii += 1

        ArrMunIbge(ii) = 2210631
        ii += 1

        ArrMunIbge(ii) = 2210656
        ii += 1

        ArrMunIbge(ii) = 2210706
        ii += 1

        ArrMunIbge(ii) = 2210805
        ii += 1

        ArrMunIbge(ii) = 2210904
        ii += 1

        ArrMunIbge(ii) = 2210938
        ii += 1

        ArrMunIbge(ii) = 2210953
        ii += 1

        ' The codes are compared as whole numbers, so the ascending order holds where the middle
        ' digits roll over, as from 2209971 to 2210003 above. 2210979 weighs to 2,4,1,0,9,5, which
        ' total 21, and the rule gives 9, matching the stored digit.
        ArrMunIbge(ii) = 2210979
        ii += 1

        ArrMunIbge(ii) = 2211001
        ii += 1

        ArrMunIbge(ii) = 2211100
        ii += 1

        ArrMunIbge(ii) = 2211209
        ii += 1

        ArrMunIbge(ii) = 2211308
        ii += 1

        ArrMunIbge(ii) = 2211357
        ii += 1

        ArrMunIbge(ii) = 2211407
        ii += 1

        ArrMunIbge(ii) = 2211506
        ii += 1

        ArrMunIbge(ii) = 2211605
        ii += 1

        ' Last entry with prefix 22. At this point ii has moved 224 slots past its starting value.
        ArrMunIbge(ii) = 2211704
        ii += 1

        ' First of 184 entries with prefix 23, running through 2314102. They follow the prefix 22
        ' block directly, with no separator slot between the groups.
        ArrMunIbge(ii) = 2300101
        ' With ii entering as 0, 2300101 was just stored at slot 224, and this increment moves ii
        ' to 225. The ascending order also holds across the join between prefixes, since 2211704
        ' is less than 2300101.
        ii += 1

        ' 2300150 shows the two-figure case at the last weighted position. 5 × 2 = 10 counts as 1,
        ' so 2,6,0,0,1,1 total 10. The rule gives (10 - 0) mod 10 = 0, which matches the final 0.
        ArrMunIbge(ii) = 2300150
        ii += 1

        ArrMunIbge(ii) = 2300200
        ii += 1

        ArrMunIbge(ii) = 2300309
        ii += 1

        ArrMunIbge(ii) = 2300408
        ii += 1

        ArrMunIbge(ii) = 2300507
        ii += 1

        ArrMunIbge(ii) = 2300606
        ii += 1

        ArrMunIbge(ii) = 2300705
        ii += 1

        ArrMunIbge(ii) = 2300754
        ii += 1

        ArrMunIbge(ii) = 2300804
        ii += 1

        ArrMunIbge(ii) = 2300903
        ii += 1

        ArrMunIbge(ii) = 2301000
        ii += 1

        ArrMunIbge(ii) = 2301109
        ii += 1

        ArrMunIbge(ii) = 2301208
        ii += 1

        ArrMunIbge(ii) = 2301257
        ii += 1

        ArrMunIbge(ii) = 2301307
        ii += 1

        ArrMunIbge(ii) = 2301406
        ii += 1

        ArrMunIbge(ii) = 2301505
        ii += 1

        ArrMunIbge(ii) = 2301604
        ii += 1

        ArrMunIbge(ii) = 2301703
        ii += 1

        ArrMunIbge(ii) = 2301802
        ii += 1

        ArrMunIbge(ii) = 2301851
        ii += 1

        ArrMunIbge(ii) = 2301901
        ii += 1

        ArrMunIbge(ii) = 2301950
        ii += 1

        ArrMunIbge(ii) = 2302008
        ii += 1

        ArrMunIbge(ii) = 2302057
        ii += 1

        ArrMunIbge(ii) = 2302107
        ii += 1

        ArrMunIbge(ii) = 2302206
        ii += 1

        ArrMunIbge(ii) = 2302305
        ii += 1

        ArrMunIbge(ii) = 2302404
        ii += 1

        ArrMunIbge(ii) = 2302503
        ii += 1

        ArrMunIbge(ii) = 2302602
        ii += 1

        ArrMunIbge(ii) = 2302701
        ii += 1

        ArrMunIbge(ii) = 2302800
        ii += 1

        ArrMunIbge(ii) = 2302909
        ii += 1

        ArrMunIbge(ii) = 2303006
        ii += 1

        ArrMunIbge(ii) = 2303105
        ii += 1

        ArrMunIbge(ii) = 2303204
        ii += 1

        ArrMunIbge(ii) = 2303303
        ii += 1

        ArrMunIbge(ii) = 2303402
        ii += 1

        ArrMunIbge(ii) = 2303501
        ii += 1

        ArrMunIbge(ii) = 2303600
        ii += 1

        ArrMunIbge(ii) = 2303659
        ii += 1

        ArrMunIbge(ii) = 2303709
        ii += 1

        ArrMunIbge(ii) = 2303808
        ii += 1

        ArrMunIbge(ii) = 2303907
        ii += 1

        ArrMunIbge(ii) = 2303931
        ii += 1

        ArrMunIbge(ii) = 2303956
        ii += 1

        ArrMunIbge(ii) = 2304004
        ii += 1

        ArrMunIbge(ii) = 2304103
        ii += 1

        ArrMunIbge(ii) = 2304202
        ii += 1

        ' 2304236 weighs to 2,6,0,8,2,6, which total 24. The rule gives 6, the stored digit.
        ArrMunIbge(ii) = 2304236
        ii += 1

        ArrMunIbge(ii) = 2304251
        ii += 1

        ArrMunIbge(ii) = 2304269
        ii += 1

        ArrMunIbge(ii) = 2304277
        ii += 1

        ArrMunIbge(ii) = 2304285
        ii += 1

        ArrMunIbge(ii) = 2304301
        ii += 1

        ArrMunIbge(ii) = 2304350
        ii += 1

        ArrMunIbge(ii) = 2304400
        ii += 1

        ArrMunIbge(ii) = 2304459
        ii += 1

        ArrMunIbge(ii) = 2304509
        ii += 1

        ArrMunIbge(ii) = 2304608
        ii += 1

        ArrMunIbge(ii) = 2304657
        ii += 1

        ArrMunIbge(ii) = 2304707
        ii += 1

        ArrMunIbge(ii) = 2304806
        ii += 1

        ArrMunIbge(ii) = 2304905
        ii += 1

        ArrMunIbge(ii) = 2304954
        ii += 1

        ArrMunIbge(ii) = 2305001
        ii += 1

        ArrMunIbge(ii) = 2305100
        ii += 1

        ArrMunIbge(ii) = 2305209
        ii += 1

        ' For 2305233, 5 × 2 = 10 counts as 1, giving 2,6,0,1,2,6 with a total of 17. The rule
        ' gives 3, which matches.
        ArrMunIbge(ii) = 2305233
        ii += 1

        ArrMunIbge(ii) = 2305266
        ii += 1

        ArrMunIbge(ii) = 2305308
        ii += 1

        ArrMunIbge(ii) = 2305332
        ii += 1

        ArrMunIbge(ii) = 2305357
        ii += 1

        ArrMunIbge(ii) = 2305407
        ii += 1

        ArrMunIbge(ii) = 2305506
        ii += 1

        ArrMunIbge(ii) = 2305605
        ii += 1

        ArrMunIbge(ii) = 2305654
        ii += 1

        ArrMunIbge(ii) = 2305704
        ii += 1

        ArrMunIbge(ii) = 2305803
        ii += 1

        ArrMunIbge(ii) = 2305902
        ii += 1

        ArrMunIbge(ii) = 2306009
        ii += 1

        ArrMunIbge(ii) = 2306108
        ii += 1

        ArrMunIbge(ii) = 2306207
        ii += 1

        ArrMunIbge(ii) = 2306256
        ii += 1

        ArrMunIbge(ii) = 2306306
        ii += 1

        ArrMunIbge(ii) = 2306405
        ii += 1

        ArrMunIbge(ii) = 2306504
        ii += 1

        ArrMunIbge(ii) = 2306553
        ii += 1

        ArrMunIbge(ii) = 2306603
        ii += 1

        ArrMunIbge(ii) = 2306702
        ii += 1

        ArrMunIbge(ii) = 2306801
        ii += 1

        ArrMunIbge(ii) = 2306900
        ii += 1

        ArrMunIbge(ii) = 2307007
        ii += 1

        ArrMunIbge(ii) = 2307106
        ii += 1

        ArrMunIbge(ii) = 2307205
        ii += 1

        ArrMunIbge(ii) = 2307254
        ii += 1

        ArrMunIbge(ii) = 2307304
        ii += 1

        ArrMunIbge(ii) = 2307403
        ii += 1

        ArrMunIbge(ii) = 2307502
        ii += 1

        ArrMunIbge(ii) = 2307601
        ii += 1

        ' 2307635 weighs to 2,6,0,5,6,6, with 14 counted as 5, for a total of 25. The rule gives
        ' 5, which matches.
        ArrMunIbge(ii) = 2307635
        ii += 1

        ArrMunIbge(ii) = 2307650
        ii += 1

        ArrMunIbge(ii) = 2307700
        ii += 1

        ArrMunIbge(ii) = 2307809
        ii += 1

        ArrMunIbge(ii) = 2307908
        ii += 1

        ArrMunIbge(ii) = 2308005
        ii += 1

        ArrMunIbge(ii) = 2308104
        ii += 1

        ArrMunIbge(ii) = 2308203
        ii += 1

        ArrMunIbge(ii) = 2308302
        ii += 1

        ArrMunIbge(ii) = 2308351
        ii += 1

        ArrMunIbge(ii) = 2308377
        ii += 1

        ArrMunIbge(ii) = 2308401
        ii += 1

        ArrMunIbge(ii) = 2308500
        ii += 1

        ArrMunIbge(ii) = 2308609
        ii += 1

        ArrMunIbge(ii) = 2308708
        ii += 1

        ArrMunIbge(ii) = 2308807
        ii += 1

        ArrMunIbge(ii) = 2308906
        ii += 1

        ArrMunIbge(ii) = 2309003
        ii += 1

        ArrMunIbge(ii) = 2309102
        ii += 1

        ArrMunIbge(ii) = 2309201
        ii += 1

        ArrMunIbge(ii) = 2309300
        ii += 1

        ArrMunIbge(ii) = 2309409
        ii += 1

        ArrMunIbge(ii) = 2309458
        ii += 1

        ArrMunIbge(ii) = 2309508
        ii += 1

        ArrMunIbge(ii) = 2309607
        ii += 1

        ArrMunIbge(ii) = 2309706
        ii += 1

        ArrMunIbge(ii) = 2309805
        ii += 1

        ArrMunIbge(ii) = 2309904
        ii += 1

        ArrMunIbge(ii) = 2310001
        ii += 1

        ArrMunIbge(ii) = 2310100
        ii += 1

        ArrMunIbge(ii) = 2310209
        ii += 1

        ArrMunIbge(ii) = 2310258
        ii += 1

        ArrMunIbge(ii) = 2310308
        ii += 1

        ArrMunIbge(ii) = 2310407
        ii += 1

        ArrMunIbge(ii) = 2310506
        ii += 1

        ArrMunIbge(ii) = 2310605
        ii += 1

        ArrMunIbge(ii) = 2310704
        ii += 1

        ArrMunIbge(ii) = 2310803
        ii += 1

        ArrMunIbge(ii) = 2310852
        ii += 1

        ArrMunIbge(ii) = 2310902
        ii += 1

        ArrMunIbge(ii) = 2310951
        ii += 1

        ArrMunIbge(ii) = 2311009
        ii += 1

        ArrMunIbge(ii) = 2311108
        ii += 1

        ArrMunIbge(ii) = 2311207
        ii += 1

        ' 2311231 weighs to 2,6,1,2,2,6, which total 19. The rule gives 1, the stored digit.
        ArrMunIbge(ii) = 2311231
        ii += 1

        ArrMunIbge(ii) = 2311264
        ii += 1

        ArrMunIbge(ii) = 2311306
        ii += 1

        ArrMunIbge(ii) = 2311355
        ii += 1

        ArrMunIbge(ii) = 2311405
        ii += 1

        ArrMunIbge(ii) = 2311504
        ii += 1

        ArrMunIbge(ii) = 2311603
        ii += 1

        ArrMunIbge(ii) = 2311702
        ii += 1

        ArrMunIbge(ii) = 2311801
        ii += 1

        ArrMunIbge(ii) = 2311900
        ii += 1

        ArrMunIbge(ii) = 2311959
        ii += 1

        ArrMunIbge(ii) = 2312007
        ii += 1

        ArrMunIbge(ii) = 2312106
        ii += 1

        ArrMunIbge(ii) = 2312205
        ii += 1

        ArrMunIbge(ii) = 2312304
        ii += 1

        ArrMunIbge(ii) = 2312403
        ii += 1

        ArrMunIbge(ii) = 2312502
        ii += 1

        ArrMunIbge(ii) = 2312601
        ii += 1

        ArrMunIbge(ii) = 2312700
        ii += 1

        ArrMunIbge(ii) = 2312809
        ii += 1

        ArrMunIbge(ii) = 2312908
        ii += 1

        ArrMunIbge(ii) = 2313005
        ii += 1

        ArrMunIbge(ii) = 2313104
        ii += 1

        ArrMunIbge(ii) = 2313203
        ii += 1

        ArrMunIbge(ii) = 2313252
        ii += 1

        ' Inserting a code anywhere moves every later code up by one slot. It also makes the 798
        ' total and the prefix counts stated in these comments one larger. The room ArrMunIbge
        ' must provide past the entry value of ii grows by one as well.
        ArrMunIbge(ii) = 2313302
        ii += 1

        ArrMunIbge(ii) = 2313351
        ii += 1

        ArrMunIbge(ii) = 2313401
        ii += 1

        ArrMunIbge(ii) = 2313500
        ii += 1

        ArrMunIbge(ii) = 2313559
        ii += 1

        ArrMunIbge(ii) = 2313609
        ii += 1

        ArrMunIbge(ii) = 2313708
        ii += 1

        ArrMunIbge(ii) = 2313757
        ii += 1

        ArrMunIbge(ii) = 2313807
        ii += 1

        ArrMunIbge(ii) = 2313906
        ii += 1

        ArrMunIbge(ii) = 2313955
        ii += 1

        ArrMunIbge(ii) = 2314003
        ii += 1

        ' Last entry with prefix 23. At this point ii has moved 408 slots past its starting value
        ' (224 + 184).
        ArrMunIbge(ii) = 2314102
        ii += 1

        ' First of 167 entries with prefix 24, running through 2415008.
        ArrMunIbge(ii) = 2400109
        ' 2400109, just stored, sits at the entry value of ii plus 408, that is 224 plus 184. Its
        ' digits weigh to 2,8,0,0,1,0, which total 11, and the rule gives 9, matching the stored
        ' digit.
        ii += 1

        ArrMunIbge(ii) = 2400208
        ii += 1

        ArrMunIbge(ii) = 2400307
        ii += 1

        ArrMunIbge(ii) = 2400406
        ii += 1

        ArrMunIbge(ii) = 2400505
        ii += 1

        ArrMunIbge(ii) = 2400604
        ii += 1

        ArrMunIbge(ii) = 2400703
        ii += 1

        ArrMunIbge(ii) = 2400802
        ii += 1

        ArrMunIbge(ii) = 2400901
        ii += 1

        ArrMunIbge(ii) = 2401008
        ii += 1

        ArrMunIbge(ii) = 2401107
        ii += 1

        ArrMunIbge(ii) = 2401206
        ii += 1

        ArrMunIbge(ii) = 2401305
        ii += 1

        ArrMunIbge(ii) = 2401404
        ii += 1

        ArrMunIbge(ii) = 2401453
        ii += 1

        ArrMunIbge(ii) = 2401503
        ii += 1

        ArrMunIbge(ii) = 2401602
        ii += 1

        ArrMunIbge(ii) = 2401651
        ii += 1

        ArrMunIbge(ii) = 2401701
        ii += 1

        ArrMunIbge(ii) = 2401800
        ii += 1

        ArrMunIbge(ii) = 2401859
        ii += 1

        ArrMunIbge(ii) = 2401909
        ii += 1

        ArrMunIbge(ii) = 2402006
        ii += 1

        ArrMunIbge(ii) = 2402105
        ii += 1

        ArrMunIbge(ii) = 2402204
        ii += 1

        ArrMunIbge(ii) = 2402303
        ii += 1

        ArrMunIbge(ii) = 2402402
        ii += 1

        ArrMunIbge(ii) = 2402501
        ii += 1

        ArrMunIbge(ii) = 2402600
        ii += 1

        ArrMunIbge(ii) = 2402709
        ii += 1

        ArrMunIbge(ii) = 2402808
        ii += 1

        ArrMunIbge(ii) = 2402907
        ii += 1

        ArrMunIbge(ii) = 2403004
        ii += 1

        ArrMunIbge(ii) = 2403103
        ii += 1

        ArrMunIbge(ii) = 2403202
        ii += 1

        ArrMunIbge(ii) = 2403251
        ii += 1

        ArrMunIbge(ii) = 2403301
        ii += 1

        ArrMunIbge(ii) = 2403400
        ii += 1

        ArrMunIbge(ii) = 2403509
        ii += 1

        ArrMunIbge(ii) = 2403608
        ii += 1

        ArrMunIbge(ii) = 2403707
        ii += 1

        ArrMunIbge(ii) = 2403756
        ii += 1

        ArrMunIbge(ii) = 2403806
        ii += 1

        ArrMunIbge(ii) = 2403905
        ii += 1

        ArrMunIbge(ii) = 2404002
        ii += 1

        ArrMunIbge(ii) = 2404101
        ii += 1

        ArrMunIbge(ii) = 2404200
        ii += 1

        ArrMunIbge(ii) = 2404309
        ii += 1

        ArrMunIbge(ii) = 2404408
        ii += 1

        ArrMunIbge(ii) = 2404507
        ii += 1

        ArrMunIbge(ii) = 2404606
        ii += 1

        ArrMunIbge(ii) = 2404705
        ii += 1

        ArrMunIbge(ii) = 2404804
        ii += 1

        ' 2404853 weighs to 2,8,0,8,8,1, with 10 counted as 1, for a total of 27. The rule gives
        ' 3, which matches.
        ArrMunIbge(ii) = 2404853
        ii += 1

        ArrMunIbge(ii) = 2404903
        ii += 1

        ArrMunIbge(ii) = 2405009
        ii += 1

        ArrMunIbge(ii) = 2405108
        ii += 1

        ArrMunIbge(ii) = 2405207
        ii += 1

        ArrMunIbge(ii) = 2405306
        ii += 1

        ArrMunIbge(ii) = 2405405
        ii += 1

        ArrMunIbge(ii) = 2405504
        ii += 1

        ArrMunIbge(ii) = 2405603
        ii += 1

        ArrMunIbge(ii) = 2405702
        ii += 1

        ArrMunIbge(ii) = 2405801
        ii += 1

        ArrMunIbge(ii) = 2405900
        ii += 1

        ArrMunIbge(ii) = 2406007
        ii += 1

        ArrMunIbge(ii) = 2406106
        ii += 1

        ArrMunIbge(ii) = 2406155
        ii += 1

        ArrMunIbge(ii) = 2406205
        ii += 1

        ArrMunIbge(ii) = 2406304
        ii += 1

        ArrMunIbge(ii) = 2406403
        ii += 1

        ArrMunIbge(ii) = 2406502
        ii += 1

        ArrMunIbge(ii) = 2406601
        ii += 1

        ArrMunIbge(ii) = 2406700
        ii += 1

        ArrMunIbge(ii) = 2406809
        ii += 1

        ArrMunIbge(ii) = 2406908
        ii += 1

        ArrMunIbge(ii) = 2407005
        ii += 1

        ArrMunIbge(ii) = 2407104
        ii += 1

        ArrMunIbge(ii) = 2407203
        ii += 1

        ArrMunIbge(ii) = 2407252
        ii += 1

        ArrMunIbge(ii) = 2407302
        ii += 1

        ArrMunIbge(ii) = 2407401
        ii += 1

        ArrMunIbge(ii) = 2407500
        ii += 1

        ArrMunIbge(ii) = 2407609
        ii += 1

        ArrMunIbge(ii) = 2407708
        ii += 1

        ArrMunIbge(ii) = 2407807
        ii += 1

        ArrMunIbge(ii) = 2407906
        ii += 1

        ArrMunIbge(ii) = 2408003
        ii += 1

        ArrMunIbge(ii) = 2408102
        ii += 1

        ArrMunIbge(ii) = 2408201
        ii += 1

        ArrMunIbge(ii) = 2408300
        ii += 1

        ArrMunIbge(ii) = 2408409
        ii += 1

        ArrMunIbge(ii) = 2408508
        ii += 1

        ArrMunIbge(ii) = 2408607
        ii += 1

        ArrMunIbge(ii) = 2408706
        ii += 1

        ArrMunIbge(ii) = 2408805
        ii += 1

        ArrMunIbge(ii) = 2408904
        ii += 1

        ' The next value jumps from 2408953 to 2409100. Ascending order is all the list keeps, not
        ' consecutive numbering, so a gap in the sequence is not an error by itself.
        ArrMunIbge(ii) = 2408953
        ' 2408953, just stored, is at offset 505 from the entry value of ii. Its products
        ' 2,8,0,7,9,1 (16 counted as 7 and 10 as 1) total 27, and the rule gives 3, which matches.
        ii += 1

        ' 2409100 takes offset 506, right after 2408953, even though the two values differ by 147.
        ' Slot positions follow the order of entries and never the size of the step between them.
        ' Its products 2,8,0,9,1,0 (18 counted as 9) total 20, and the rule gives 0, which
        ' matches.
        ArrMunIbge(ii) = 2409100
        ii += 1

        ArrMunIbge(ii) = 2409209
        ii += 1

        ArrMunIbge(ii) = 2409308
        ii += 1

        ArrMunIbge(ii) = 2409332
        ii += 1

        ArrMunIbge(ii) = 2409407
        ii += 1

        ArrMunIbge(ii) = 2409506
        ii += 1

        ArrMunIbge(ii) = 2409605
        ii += 1

        ArrMunIbge(ii) = 2409704
        ii += 1

        ArrMunIbge(ii) = 2409803
        ii += 1

        ArrMunIbge(ii) = 2409902
        ii += 1

        ArrMunIbge(ii) = 2410009
        ii += 1

        ArrMunIbge(ii) = 2410108
        ii += 1

        ArrMunIbge(ii) = 2410207
        ii += 1

        ArrMunIbge(ii) = 2410256
        ii += 1

        ArrMunIbge(ii) = 2410306
        ii += 1

        ArrMunIbge(ii) = 2410405
        ii += 1

        ArrMunIbge(ii) = 2410504
        ii += 1

        ArrMunIbge(ii) = 2410603
        ii += 1

        ArrMunIbge(ii) = 2410702
        ii += 1

        ArrMunIbge(ii) = 2410801
        ii += 1

        ArrMunIbge(ii) = 2410900
        ii += 1

        ArrMunIbge(ii) = 2411007
        ii += 1

        ArrMunIbge(ii) = 2411056
        ii += 1

        ArrMunIbge(ii) = 2411106
        ii += 1

        ArrMunIbge(ii) = 2411205
        ii += 1

        ' The step from 2411205 to 2411403 is 198. Because gaps like this occur, the slot of a
        ' code cannot be derived from the code's value by arithmetic. It follows only from its
        ' position in this sequence.
        ArrMunIbge(ii) = 2411403
        ii += 1

        ' 2411429 weighs to 2,8,1,2,4,4, which total 21. The rule gives 9, the stored digit.
        ArrMunIbge(ii) = 2411429
        ii += 1

        ArrMunIbge(ii) = 2411502
        ii += 1

        ArrMunIbge(ii) = 2411601
        ii += 1

        ArrMunIbge(ii) = 2411700
        ii += 1

        ArrMunIbge(ii) = 2411809
        ii += 1

        ArrMunIbge(ii) = 2411908
        ii += 1

        ArrMunIbge(ii) = 2412005
        ii += 1

        ArrMunIbge(ii) = 2412104
        ii += 1

        ArrMunIbge(ii) = 2412203
        ii += 1

        ArrMunIbge(ii) = 2412302
        ii += 1

        ArrMunIbge(ii) = 2412401
        ii += 1

        ArrMunIbge(ii) = 2412500
        ii += 1

        ArrMunIbge(ii) = 2412559
        ii += 1

        ArrMunIbge(ii) = 2412609
        ii += 1

        ArrMunIbge(ii) = 2412708
        ii += 1

        ArrMunIbge(ii) = 2412807
        ii += 1

        ArrMunIbge(ii) = 2412906
        ii += 1

        ArrMunIbge(ii) = 2413003
        ii += 1

        ArrMunIbge(ii) = 2413102
        ii += 1

        ArrMunIbge(ii) = 2413201
        ii += 1

        ArrMunIbge(ii) = 2413300
        ii += 1

        ArrMunIbge(ii) = 2413359
        ii += 1

        ArrMunIbge(ii) = 2413409
        ii += 1

        ArrMunIbge(ii) = 2413508
        ii += 1

        ArrMunIbge(ii) = 2413557
        ii += 1

        ArrMunIbge(ii) = 2413607
        ii += 1

        ArrMunIbge(ii) = 2413706
        ii += 1

        ArrMunIbge(ii) = 2413805
        ii += 1

        ArrMunIbge(ii) = 2413904
        ii += 1

        ArrMunIbge(ii) = 2414001
        ii += 1

        ArrMunIbge(ii) = 2414100
        ii += 1

        ArrMunIbge(ii) = 2414159
        ii += 1

        ArrMunIbge(ii) = 2414209
        ii += 1

        ArrMunIbge(ii) = 2414308
        ii += 1

        ArrMunIbge(ii) = 2414407
        ii += 1

        ' 2414456 weighs to 2,8,1,8,4,1, with 10 counted as 1, for a total of 24. The rule gives
        ' 6, which matches.
        ArrMunIbge(ii) = 2414456
        ii += 1

        ArrMunIbge(ii) = 2414506
        ii += 1

        ArrMunIbge(ii) = 2414605
        ii += 1

        ArrMunIbge(ii) = 2414704
        ii += 1

        ArrMunIbge(ii) = 2414753
        ii += 1

        ArrMunIbge(ii) = 2414803
        ii += 1

        ArrMunIbge(ii) = 2414902
        ii += 1

        ' Last entry with prefix 24. At this point ii has moved 575 slots past its starting value
        ' (224 + 184 + 167).
        ArrMunIbge(ii) = 2415008
        ii += 1

        ' First of 223 entries with prefix 25, running through 2517407.
        ArrMunIbge(ii) = 2500106
        ' 2500106, just stored, is at offset 575, that is 224 plus 184 plus 167. With ii entering
        ' as 0, ii leaves this line as 576. Its second digit 5 doubles to 10 and counts as 1, so
        ' 2,1,0,0,1,0 total 4, and the rule gives 6, which matches.
        ii += 1

        ArrMunIbge(ii) = 2500205
        ii += 1

        ArrMunIbge(ii) = 2500304
        ii += 1

        ArrMunIbge(ii) = 2500403
        ii += 1

        ArrMunIbge(ii) = 2500502
        ii += 1

        ' 2500536 weighs to 2,1,0,0,5,6, which total 14. The rule gives 6, the stored digit.
        ArrMunIbge(ii) = 2500536
        ii += 1

        ArrMunIbge(ii) = 2500577
        ii += 1

        ArrMunIbge(ii) = 2500601
        ii += 1

        ArrMunIbge(ii) = 2500700
        ii += 1

        ArrMunIbge(ii) = 2500734
        ii += 1

        ArrMunIbge(ii) = 2500775
        ii += 1

        ArrMunIbge(ii) = 2500809
        ii += 1

        ArrMunIbge(ii) = 2500908
        ii += 1

        ArrMunIbge(ii) = 2501005
        ii += 1

        ArrMunIbge(ii) = 2501104
        ii += 1

        ArrMunIbge(ii) = 2501153
        ii += 1

        ArrMunIbge(ii) = 2501203
        ii += 1

        ArrMunIbge(ii) = 2501302
        ii += 1

        ArrMunIbge(ii) = 2501351
        ii += 1

        ArrMunIbge(ii) = 2501401
        ii += 1

        ArrMunIbge(ii) = 2501500
        ii += 1

        ArrMunIbge(ii) = 2501534
        ii += 1

        ArrMunIbge(ii) = 2501575
        ii += 1

        ArrMunIbge(ii) = 2501609
        ii += 1

        ArrMunIbge(ii) = 2501708
        ii += 1

        ArrMunIbge(ii) = 2501807
        ii += 1

        ArrMunIbge(ii) = 2501906
        ii += 1

        ArrMunIbge(ii) = 2502003
        ii += 1

        ArrMunIbge(ii) = 2502052
        ii += 1

        ArrMunIbge(ii) = 2502102
        ii += 1

        ArrMunIbge(ii) = 2502151
        ii += 1

        ArrMunIbge(ii) = 2502201
        ii += 1

        ArrMunIbge(ii) = 2502300
        ii += 1

        ArrMunIbge(ii) = 2502409
        ii += 1

        ArrMunIbge(ii) = 2502508
        ii += 1

        ArrMunIbge(ii) = 2502607
        ii += 1

        ArrMunIbge(ii) = 2502706
        ii += 1

        ArrMunIbge(ii) = 2502805
        ii += 1

        ArrMunIbge(ii) = 2502904
        ii += 1

        ArrMunIbge(ii) = 2503001
        ii += 1

        ArrMunIbge(ii) = 2503100
        ii += 1

        ArrMunIbge(ii) = 2503209
        ii += 1

        ArrMunIbge(ii) = 2503308
        ii += 1

        ArrMunIbge(ii) = 2503407
        ii += 1

        ArrMunIbge(ii) = 2503506
        ii += 1

        ArrMunIbge(ii) = 2503555
        ii += 1

        ArrMunIbge(ii) = 2503605
        ii += 1

        ArrMunIbge(ii) = 2503704
        ii += 1

        ArrMunIbge(ii) = 2503753
        ii += 1

        ArrMunIbge(ii) = 2503803
        ii += 1

        ArrMunIbge(ii) = 2503902
        ii += 1

        ArrMunIbge(ii) = 2504009
        ii += 1

        ArrMunIbge(ii) = 2504033
        ii += 1

        ArrMunIbge(ii) = 2504074
        ii += 1

        ArrMunIbge(ii) = 2504108
        ii += 1

        ArrMunIbge(ii) = 2504157
        ii += 1

        ArrMunIbge(ii) = 2504207
        ii += 1

        ArrMunIbge(ii) = 2504306
        ii += 1

        ArrMunIbge(ii) = 2504355
        ii += 1

        ArrMunIbge(ii) = 2504405
        ii += 1

        ArrMunIbge(ii) = 2504504
        ii += 1

        ArrMunIbge(ii) = 2504603
        ii += 1

        ArrMunIbge(ii) = 2504702
        ii += 1

        ArrMunIbge(ii) = 2504801
        ii += 1

        ArrMunIbge(ii) = 2504850
        ii += 1

        ArrMunIbge(ii) = 2504900
        ii += 1

        ArrMunIbge(ii) = 2505006
        ii += 1

        ArrMunIbge(ii) = 2505105
        ii += 1

        ArrMunIbge(ii) = 2505204
        ii += 1

        ' 2505238 weighs to 2,1,0,1,2,6, with both tens counted as 1, for a total of 12. The rule
        ' gives 8, which matches.
        ArrMunIbge(ii) = 2505238
        ii += 1

        ArrMunIbge(ii) = 2505279
        ii += 1

        ArrMunIbge(ii) = 2505303
        ii += 1

        ArrMunIbge(ii) = 2505352
        ii += 1

        ArrMunIbge(ii) = 2505402
        ii += 1

        ArrMunIbge(ii) = 2505501
        ii += 1

        ArrMunIbge(ii) = 2505600
        ii += 1

        ArrMunIbge(ii) = 2505709
        ii += 1

        ArrMunIbge(ii) = 2505808
        ii += 1

        ArrMunIbge(ii) = 2505907
        ii += 1

        ArrMunIbge(ii) = 2506004
        ii += 1

        ArrMunIbge(ii) = 2506103
        ii += 1

        ArrMunIbge(ii) = 2506202
        ii += 1

        ArrMunIbge(ii) = 2506251
        ii += 1

        ArrMunIbge(ii) = 2506301
        ii += 1

        ArrMunIbge(ii) = 2506400
        ii += 1

        ArrMunIbge(ii) = 2506509
        ii += 1

        ArrMunIbge(ii) = 2506608
        ii += 1

        ArrMunIbge(ii) = 2506707
        ii += 1

        ArrMunIbge(ii) = 2506806
        ii += 1

        ArrMunIbge(ii) = 2506905
        ii += 1

        ArrMunIbge(ii) = 2507002
        ii += 1

        ArrMunIbge(ii) = 2507101
        ii += 1

        ArrMunIbge(ii) = 2507200
        ii += 1

        ArrMunIbge(ii) = 2507309
        ii += 1

        ArrMunIbge(ii) = 2507408
        ii += 1

        ArrMunIbge(ii) = 2507507
        ii += 1

        ArrMunIbge(ii) = 2507606
        ii += 1

        ArrMunIbge(ii) = 2507705
        ii += 1

        ArrMunIbge(ii) = 2507804
        ii += 1

        ArrMunIbge(ii) = 2507903
        ii += 1

        ArrMunIbge(ii) = 2508000
        ii += 1

        ArrMunIbge(ii) = 2508109
        ii += 1

        ArrMunIbge(ii) = 2508208
        ii += 1

        ArrMunIbge(ii) = 2508307
        ii += 1

        ArrMunIbge(ii) = 2508406
        ii += 1

        ArrMunIbge(ii) = 2508505
        ii += 1

        ArrMunIbge(ii) = 2508554
        ii += 1

        ArrMunIbge(ii) = 2508604
        ii += 1

        ArrMunIbge(ii) = 2508703
        ii += 1

        ArrMunIbge(ii) = 2508802
        ii += 1

        ArrMunIbge(ii) = 2508901
        ii += 1

        ArrMunIbge(ii) = 2509008
        ii += 1

        ArrMunIbge(ii) = 2509057
        ii += 1

        ArrMunIbge(ii) = 2509107
        ii += 1

        ArrMunIbge(ii) = 2509156
        ii += 1

        ArrMunIbge(ii) = 2509206
        ii += 1

        ArrMunIbge(ii) = 2509305
        ii += 1

        ' 2509339 weighs to 2,1,0,9,3,6, with 18 counted as 9, for a total of 21. The rule gives
        ' 9, which matches.
        ArrMunIbge(ii) = 2509339
        ii += 1

        ArrMunIbge(ii) = 2509370
        ii += 1

        ArrMunIbge(ii) = 2509396
        ii += 1

        ArrMunIbge(ii) = 2509404
        ii += 1

        ArrMunIbge(ii) = 2509503
        ii += 1

        ArrMunIbge(ii) = 2509602
        ii += 1

        ArrMunIbge(ii) = 2509701
        ii += 1

        ArrMunIbge(ii) = 2509800
        ii += 1

        ArrMunIbge(ii) = 2509909
        ii += 1

        ArrMunIbge(ii) = 2510006
        ii += 1

        ArrMunIbge(ii) = 2510105
        ii += 1

        ArrMunIbge(ii) = 2510204
        ii += 1

        ArrMunIbge(ii) = 2510303
        ii += 1

        ArrMunIbge(ii) = 2510402
        ii += 1

        ArrMunIbge(ii) = 2510501
        ii += 1

        ArrMunIbge(ii) = 2510600
        ii += 1

        ArrMunIbge(ii) = 2510659
        ii += 1

        ArrMunIbge(ii) = 2510709
        ii += 1

        ArrMunIbge(ii) = 2510808
        ii += 1

        ArrMunIbge(ii) = 2510907
        ii += 1

        ArrMunIbge(ii) = 2511004
        ii += 1

        ArrMunIbge(ii) = 2511103
        ii += 1

        ArrMunIbge(ii) = 2511202
        ii += 1

        ArrMunIbge(ii) = 2511301
        ii += 1

        ArrMunIbge(ii) = 2511400
        ii += 1

        ArrMunIbge(ii) = 2511509
        ii += 1

        ArrMunIbge(ii) = 2511608
        ii += 1

        ArrMunIbge(ii) = 2511707
        ii += 1

        ArrMunIbge(ii) = 2511806
        ii += 1

        ArrMunIbge(ii) = 2511905
        ii += 1

        ArrMunIbge(ii) = 2512002
        ii += 1

        ArrMunIbge(ii) = 2512036
        ii += 1

        ArrMunIbge(ii) = 2512077
        ii += 1

        ArrMunIbge(ii) = 2512101
        ii += 1

        ArrMunIbge(ii) = 2512200
        ii += 1

        ArrMunIbge(ii) = 2512309
        ii += 1

        ArrMunIbge(ii) = 2512408
        ii += 1

        ArrMunIbge(ii) = 2512507
        ii += 1

        ArrMunIbge(ii) = 2512606
        ii += 1

        ArrMunIbge(ii) = 2512705
        ii += 1

        ' 2512721 through 2512788 form a run of five codes with small steps between them. Each
        ' still has to sit in ascending order among its neighbours. 2512721 weighs to 2,1,1,4,7,4,
        ' which total 19, and the rule gives 1, which matches.
        ArrMunIbge(ii) = 2512721
        ii += 1

        ArrMunIbge(ii) = 2512747
        ii += 1

        ArrMunIbge(ii) = 2512754
        ii += 1

        ArrMunIbge(ii) = 2512762
        ii += 1

        ArrMunIbge(ii) = 2512788
        ii += 1

        ArrMunIbge(ii) = 2512804
        ii += 1

        ArrMunIbge(ii) = 2512903
        ii += 1

        ArrMunIbge(ii) = 2513000
        ii += 1

        ArrMunIbge(ii) = 2513109
        ii += 1

        ArrMunIbge(ii) = 2513158
        ii += 1

        ArrMunIbge(ii) = 2513208
        ii += 1

        ArrMunIbge(ii) = 2513307
        ii += 1

        ArrMunIbge(ii) = 2513356
        ii += 1

        ArrMunIbge(ii) = 2513406
        ii += 1

        ArrMunIbge(ii) = 2513505
        ii += 1

        ArrMunIbge(ii) = 2513604
        ii += 1

        ArrMunIbge(ii) = 2513653
        ii += 1

        ArrMunIbge(ii) = 2513703
        ii += 1

        ArrMunIbge(ii) = 2513802
        ii += 1

        ArrMunIbge(ii) = 2513851
        ii += 1

        ArrMunIbge(ii) = 2513901
        ii += 1

        ' 2513927 weighs to 2,1,1,6,9,4, which total 23. The rule gives 7, the stored digit.
        ArrMunIbge(ii) = 2513927
        ii += 1

        ArrMunIbge(ii) = 2513943
        ii += 1

        ArrMunIbge(ii) = 2513968
        ii += 1

        ' 2513984 weighs to 2,1,1,6,9,7, with 16 counted as 7, for a total of 26. The rule gives
        ' 4, which matches.
        ArrMunIbge(ii) = 2513984
        ii += 1

        ArrMunIbge(ii) = 2514008
        ii += 1

        ArrMunIbge(ii) = 2514107
        ii += 1

        ArrMunIbge(ii) = 2514206
        ii += 1

        ArrMunIbge(ii) = 2514305
        ii += 1

        ArrMunIbge(ii) = 2514404
        ii += 1

        ArrMunIbge(ii) = 2514453
        ii += 1

        ArrMunIbge(ii) = 2514503
        ii += 1

        ArrMunIbge(ii) = 2514552
        ii += 1

        ArrMunIbge(ii) = 2514602
        ii += 1

        ArrMunIbge(ii) = 2514651
        ii += 1

        ArrMunIbge(ii) = 2514701
        ii += 1

        ArrMunIbge(ii) = 2514800
        ii += 1

        ArrMunIbge(ii) = 2514909
        ii += 1

        ArrMunIbge(ii) = 2515005
        ii += 1

        ArrMunIbge(ii) = 2515104
        ii += 1

        ArrMunIbge(ii) = 2515203
        ii += 1

        ArrMunIbge(ii) = 2515302
        ii += 1

        ArrMunIbge(ii) = 2515401
        ii += 1

        ArrMunIbge(ii) = 2515500
        ii += 1

        ArrMunIbge(ii) = 2515609
        ii += 1

        ArrMunIbge(ii) = 2515708
        ii += 1

        ArrMunIbge(ii) = 2515807
        ii += 1

        ArrMunIbge(ii) = 2515906
        ii += 1

        ' 2515930 weighs to 2,1,1,1,9,6, with 10 counted as 1, for a total of 20. The rule gives
        ' 0, which matches the final 0.
        ArrMunIbge(ii) = 2515930
        ii += 1

        ArrMunIbge(ii) = 2515971
        ii += 1

        ArrMunIbge(ii) = 2516003
        ii += 1

        ArrMunIbge(ii) = 2516102
        ii += 1

        ArrMunIbge(ii) = 2516151
        ii += 1

        ArrMunIbge(ii) = 2516201
        ii += 1

        ArrMunIbge(ii) = 2516300
        ii += 1

        ArrMunIbge(ii) = 2516409
        ii += 1

        ArrMunIbge(ii) = 2516508
        ii += 1

        ArrMunIbge(ii) = 2516607
        ii += 1

        ArrMunIbge(ii) = 2516706
        ii += 1

        ArrMunIbge(ii) = 2516755
        ii += 1

        ArrMunIbge(ii) = 2516805
        ii += 1

        ArrMunIbge(ii) = 2516904
        ii += 1

        ArrMunIbge(ii) = 2517001
        ii += 1

        ArrMunIbge(ii) = 2517100
        ii += 1

        ' 2517209 is the second-to-last code, at offset 796 from the entry value of ii. Its
        ' products 2,1,1,5,2,0 total 11, and the rule gives 9, which matches.
        ArrMunIbge(ii) = 2517209
        ii += 1

        ' Final entry. After this increment ii is exactly 798 past its value on entry (224 + 184 +
        ' 167 + 223). Any code appended by a later call starts at that slot.
        ArrMunIbge(ii) = 2517407
        ii += 1
    End Sub

End Class
