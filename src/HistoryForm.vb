<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class HistoryForm
    Inherits Form

#Region " 定数 "

    ''' <summary>
    ''' The values in this region are stored as Base64 text, so any replacement has to be encoded
    ''' the same way to keep the same form.
    ''' </summary>
    Private Const AllowedHostFragment As String = "dwB3AHcALgBhAG0AYQB6AG8AbgAuAGMAbwAuAGoAcAA="
    ''' <summary>
    ''' Every value in this Private block is a compile-time String constant, so only members of this
    ''' class can name it, and an edit takes effect only after the project is rebuilt.
    ''' </summary>
    Private Const EncodedText02 As String = "aAB0AHQAcABzADoALwAvAHcAdwB3AC4AYQBtAGEAegBvAG4ALgBjAG8ALgBqAHAALwBnAHAALwBjAHMAcwAvAG8AcgBkAGUAcgAtAGgAaQBzAHQAbwByAHkAPwByAGUAZgBfAD0AbgBhAHYAXwBvAHIAZABlAHIAcwBfAGYAaQByAHMAdAA="
    ''' <summary>
    ''' Base64 text is read in groups of four characters, and one or two trailing '=' fill out the
    ''' last group, so a replacement whose length is not a multiple of four cannot be decoded.
    ''' </summary>
    Private Const EncodedText03 As String = "aAB0AHQAcABzADoALwAvAHcAdwB3AC4AYQBtAGEAegBvAG4ALgBjAG8ALgBqAHAALwBnAHAALwBjAHMAcwAvAG8AcgBkAGUAcgAtAGgAaQBzAHQAbwByAHkA"
    Private Const EncodedText04 As String = "aAB0AHQAcABzADoALwAvAHcAdwB3AC4AYQBtAGEAegBvAG4ALgBjAG8ALgBqAHAALwBnAHAALwB5AG8AdQByAC0AYQBjAGMAbwB1AG4AdAAvAG8AcgBkAGUAcgAtAGgAaQBzAHQAbwByAHkA"
    Private Const EncodedText05 As String = "aAB0AHQAcABzADoALwAvAHcAdwB3AC4AYQBtAGEAegBvAG4ALgBjAG8ALgBqAHAALwB5AG8AdQByAC0AbwByAGQAZQByAHMALwA="
    Private Const EncodedText06 As String = "aAB0AHQAcABzADoALwAvAHcAdwB3AC4AYQBtAGEAegBvAG4ALgBjAG8ALgBqAHAALwBhAHAALwBzAGkAZwBuAGkAbgA="
    ''' <summary>
    ''' The height left for the controls above the browser: the browser is the form's height less
    ''' this.
    ''' </summary>
    Private Const WebViewHeightMargin As Integer = 232
    ''' <summary>
    ''' This is the first encoded value after WebViewHeightMargin, the one plain number among these
    ''' Private constants. The order in which constants are declared has no effect on their values
    ''' or on how they are used.
    ''' </summary>
    Private Const EncodedText07 As String = "ZABvAGMAdQBtAGUAbgB0AC4AZwBlAHQARQBsAGUAbQBlAG4AdABzAEIAeQBDAGwAYQBzAHMATgBhAG0AZQAoACcAeQBvAHUAcgAtAG8AcgBkAGUAcgBzAC0AYwBvAG4AdABlAG4AdAAtAGMAbwBuAHQAYQBpAG4AZQByAF8AXwBjAG8AbgB0AGUAbgB0ACcAKQBbADAAXQAuAG8AdQB0AGUAcgBUAGUAeAB0AA=="
    ''' <summary>
    ''' Short values follow the same four-character grouping: "XABuAA==" is eight characters, which
    ''' is two groups, and the second group is padded with two '='.
    ''' </summary>
    Private Const EncodedText08 As String = "XABuAA=="
    Private Const EncodedText09 As String = "XAB0AFwAbgA="
    Private Const EncodedText10 As String = "IgA="
    Private Const EncodedText11 As String = "IgAsACIA"
    Private Const EncodedText12 As String = "SjBKXFEwSFFcAG4A"
    Private Const EncodedText13 As String = "GJjOU/hmSXsgAFwAbgA="
    Private Const EncodedText14 As String = "TZEBkLZywWySMLp4jYpcAG4A"
    Private Const EncodedText15 As String = "6GyHZeVl"
    Private Const EncodedText16 As String = "tTDWMLkwrzDqMNcwtzDnMPMwsorRkeVl"
    ''' <summary>
    ''' At four characters with no '=', this value fills exactly one group, so it needs no padding.
    ''' </summary>
    Private Const EncodedText17 As String = "77+l"
    Private Const EncodedText18 As String = "dF4="
    Private Const EncodedText19 As String = "CGc="
    Private Const EncodedText20 As String = "5WU="
    Private Const EncodedText21 As String = "CFQIig=="
    Private Const EncodedText22 As String = "XAB0AA=="
    Private Const EncodedText23 As String = "LgBoAHQAbQBsAA=="
    Private Const EncodedText24 As String = "LgBjAHMAdgA="
    Private Const EncodedText25 As String = "LgB0AHgAdAA="
    Private Const EncodedText26 As String = "LgBnAGkAZgA="
    Private Const EncodedText27 As String = "LgBqAHAAZwA="
    Private Const EncodedText28 As String = "LgBwAG4AZwA="
    Private Const EncodedText29 As String = "ojDeML4w8zDobIdlZVx0aw=="
    Private Const EncodedText30 As String = "kjD6UZtSVzB+MFcwXzACMA=="
    Private Const EncodedText31 As String = "6GyHZWp191M="
    Private Const EncodedText32 As String = "jVGmXvyMZVE="
    Private Const EncodedText33 As String = "1I/BVB9nk5U="
    Private Const EncodedText34 As String = "RlXBVJIwaIg6eQ=="
    Private Const EncodedText35 As String = "6GyHZYVRuVuSMGiIOnk="
    Private Const EncodedText36 As String = "VDDobIdlRlXBVJIw"
    Private Const EncodedText37 As String = "azBNkVSQVzB+MFcwXzA="
    Private Const EncodedText38 As String = "iE6aW+VlazBkMEQwZjA="
    Private Const EncodedText39 As String = "5WV+MGcwazBKMEpcUTA="
    Private Const EncodedText40 As String = "fjBnMGswSjBKXFEwiE6aWw=="
    Private Const EncodedText41 As String = "d4NpcpIwSjCiW9hpazD0dqVjS2IhblcwfjBXMF8wAjA="
    Private Const EncodedText42 As String = "5WVrMDBSQHeITppb"
    Private Const EncodedText43 As String = "bjCTlWswMFJAd4hOmls="
    Private Const EncodedText44 As String = "enYBkAhufzA="
    Private Const EncodedText45 As String = "OI8BkC1O"
    Private Const EncodedText46 As String = "Kmd6dgGQ"
    Private Const EncodedText47 As String = "+lF3g5ZumVAtTg=="
    Private Const EncodedText48 As String = "MFJAd4hOmls="
    Private Const EncodedText49 As String = "5WVrMEowSlxRMA=="
    Private Const EncodedText50 As String = "5WVKMEpcUTAIbn8w"
    Private Const EncodedText51 As String = "bjCTlWswSjBKXFEwVzB+MFkw"
    Private Const EncodedText52 As String = "SjB3g2lybjC2csFskjC6eI2KZzBNMH4wWzCTMA=="
    Private Const EncodedText53 As String = "rTDjMPMwuzDrMAhufzA="
    Private Const EncodedText54 As String = "6GyHZW8wrTDjMPMwuzDrMFUwjDB+MFcwXzA="
    Private Const EncodedText55 As String = "azBKMEpcUTAIbn8w"
    Private Const EncodedText56 As String = "1I/BVIxbhk4="
    Private Const EncodedText57 As String = "1I/BVG8wjFuGTlcwZjBEMH4wWTACMA=="
    Private Const EncodedText58 As String = "RlXBVJIw1I/BVFcwZjBPMGAwVTBEMAIw"
    Private Const EncodedText59 As String = "TZFUkC1OZzBZMA=="
    Private Const EncodedText60 As String = "iE6aW4gwijBFkIwwZjBEMH4wWTBMMAEw"
    Private Const EncodedText61 As String = "SwBpAG4AZABsAGUAIABVAG4AbABpAG0AaQB0AGUAZAA="
    Private Const EncodedText62 As String = "xzC4ML8w6zDfMOUw/DC4MMMwrzA="
    Private Const EncodedText63 As String = "awBpAG4AZABsAGUASHI="
    Private Const EncodedText64 As String = "QQB1AGQAaQBvAGIAbwBvAGsA"
    Private Const EncodedText65 As String = "UzBuMOhsh2WSMK0w4zDzMLsw6zA="
    Private Const EncodedText66 As String = "RlXBVGswZDBEMGYw6oxPVVkwizA="
    Private Const EncodedText67 As String = "1I/BVG4w71MmVA=="
    ''' <summary>
    ''' This text is the same, character for character, as EncodedText74 further down. The two are
    ''' separate constants, so editing one leaves the other as it was.
    ''' </summary>
    Private Const EncodedText68 As String = "1I/BVEZVwVQ="
    Private Const EncodedText69 As String = "1I/BVG4wYWf2Tg=="
    Private Const EncodedText70 As String = "fjBnMAlnuVI="
    Private Const EncodedText71 As String = "6oHVUk2RAZAIbn8w"
    Private Const EncodedText72 As String = "6GyHZYVRuVtuMGiIOnloMAlZ9GY="
    Private Const EncodedText73 As String = "6GyHZWswopVZMIswT1VMmA=="
    ''' <summary>
    ''' This holds the same text as EncodedText68, so code that reads either name gets equal strings
    ''' until one of them is changed.
    ''' </summary>
    Private Const EncodedText74 As String = "1I/BVEZVwVQ="
    Private Const EncodedText75 As String = "tTDdMPwwyDCSMNdTUTCLMA=="
    Private Const EncodedText76 As String = "3zDlMPwwuDDDMK8w6TCkMNYw6TDqMJIwd43VUg=="
    Private Const EncodedText77 As String = "mlsfZ0owyDCvML9PkjBoiDp5WTCLMA=="
    Private Const EncodedText78 As String = "pE7bY0ZVwVQ="
    Private Const EncodedText79 As String = "6TCkMNYw6TDqMHgw+3nVUlkwizA="
    Private Const EncodedText80 As String = "0zDHMKow6TCkMNYw6TDqMA=="
    Private Const EncodedText81 As String = "3zDlMPwwuDDDMK8wkjDAMKYw8zDtMPwwyTA="
    Private Const EncodedText82 As String = "3zDlMPwwuDDDMK8w6TCkMNYw6TDqMHgw"
    Private Const EncodedText83 As String = "szDzMMYw8zDEMGgw73orZ24woXsGdA=="
    Private Const EncodedText84 As String = "szDzMMYw8zDEMEowiDBzMMcw0DCkMLkwkjChewZ0"
    Private Const EncodedText85 As String = "/Iy3jHt2MpOSMKF7BnQ="
    Private Const EncodedText86 As String = "RlXBVOww0zDlMPwwkjD4Zk8w"
    Private Const EncodedText87 As String = "UzBuME2RVJCSMK0w4zDzMLsw6zBZMIsw"
    Private Const EncodedText88 As String = "rjDVMMgw7DC3MPwwyDCSMHFRCWdZMIsw"
    Private Const EncodedText89 As String = "1I/BVLZywWySMLp4jYo="
    Private Const EncodedText90 As String = "1I/BVCh16TDZMOswaDDUjwGQS2IGmJIwaIg6eQ=="
    Private Const EncodedText91 As String = "QjCPMFswt4xEMP5bYYw="
    Private Const EncodedText92 As String = "C1BZMHkwZjBuMEZVwVSSMGiIOnk="
    Private Const EncodedText93 As String = "+lHBVAWAkjBViqFP"
    Private Const EncodedText94 As String = "RlXBVG4w1I/BVA=="
    Private Const EncodedText95 As String = "6GyHZZIwXpdoiDp5azBZMIsw"
    Private Const EncodedText96 As String = "SjBKXFEwiE6aW+Vl"
    Private Const EncodedText97 As String = "kCE7Yosw"
    Private Const EncodedText98 As String = "IWt4MJIh"
    Private Const EncodedText99 As String = "LgAuAC4A"
    ''' <summary>
    ''' The numbered names run up to 100 here, and the next line takes the place of 101 under a
    ''' different name, so the number in a name is not a count of the constants.
    ''' </summary>
    Private Const EncodedText100 As String = "uTDdMPMwtTD8MA=="
    ''' <summary>
    ''' This is declared as a Private Const like its neighbours, so it follows the same Base64 rule
    ''' even though its name does not follow the numbered pattern.
    ''' </summary>
    Private Const BlockForeignHostScript As String = "YQBsAGUAcgB0ACgAJwBBAG0AYQB6AG8AbgDlThZZbjDaMPwwuDCSMGiIOnlZMIswi05vMPpRZWd+MFswkzACMCcAKQA="
    ''' <summary>
    ''' This is by far the longest value in the block. Adding or removing even one character in the
    ''' text before encoding shifts every later group, so the whole string has to be re-encoded
    ''' rather than patched in place.
    ''' </summary>
    Private Const EncodedText102 As String = "PABoAHQAbQBsAD4ADQAKADwAaABlAGEAZAA+AA0ACgA8AG0AZQB0AGEAIABjAGgAYQByAHMAZQB0AD0AIgBVAFQARgAtADgAIgA+AA0ACgA8AG0AZQB0AGEAIABoAHQAdABwAC0AZQBxAHUAaQB2AD0AIgBYAC0AVQBBAC0AQwBvAG0AcABhAHQAaQBiAGwAZQAiACAAYwBvAG4AdABlAG4AdAA9ACIASQBFAD0AZQBkAGcAZQAiAD4ADQAKADwAbQBlAHQAYQAgAG4AYQBtAGUAPQAiAHYAaQBlAHcAcABvAHIAdAAiACAAYwBvAG4AdABlAG4AdAA9ACIAdwBpAGQAdABoAD0AZABlAHYAaQBjAGUALQB3AGkAZAB0AGgALAAgAGkAbgBpAHQAaQBhAGwALQBzAGMAYQBsAGUAPQAxAC4AMAAiACAALwA+AA0ACgA8AHQAaQB0AGwAZQA+AEEAbQBhAHoAbwBuAOhsh2VlXHRrPAAvAHQAaQB0AGwAZQA+AA0ACgA8AHMAdAB5AGwAZQA+AA0ACgBoADEALAAgAGgAMgAsACAAaAAzACwAIABoADQALAAgAGgANQAsACAAaAA2ACAAewANAAoAIAAgACAAIABtAGEAcgBnAGkAbgA6ACAAMAA7AA0ACgB9AA0ACgANAAoAYgBvAGQAeQAgAHsADQAKACAAIAAgACAAcABhAGQAZABpAG4AZwAtAGwAZQBmAHQAOgAgADIAMABwAHgAOwANAAoAIAAgACAAIABsAGkAbgBlAC0AaABlAGkAZwBoAHQAOgAgADEALgAyADsADQAKAH0ADQAKAA0ACgB1AGwAIAB7AA0ACgAgACAAIAAgAGQAaQBzAHAAbABhAHkAOgAgAGkAbgBsAGkAbgBlAC0AYgBsAG8AYwBrADsADQAKACAAIAAgACAAcABhAGQAZABpAG4AZwAtAGwAZQBmAHQAOgAgADEANQBwAHgAOwANAAoAfQANAAoADQAKAGwAaQAgAHsADQAKACAAIAAgACAAbABpAHMAdAAtAHMAdAB5AGwAZQA6ACAAbgBvAG4AZQA7AA0ACgB9AA0ACgANAAoAaQBtAGcAIAB7AA0ACgAgACAAIAAgAGYAbABvAGEAdAA6AGwAZQBmAHQAOwANAAoAfQANAAoADQAKAC4AaAB0AC0AYQByAGUAYQAgAHsADQAKACAAIAAgACAAZABpAHMAcABsAGEAeQA6ACAAYgBsAG8AYwBrADsADQAKACAAIAAgACAAYgBhAGMAawBnAHIAbwB1AG4AZAAtAGMAbwBsAG8AcgA6ACAAIwBmADAAZgAyAGYAMgA7AA0ACgAgACAAIAAgAHAAYQBkAGQAaQBuAGcAOgAgADEAMABwAHgAOwANAAoAfQANAAoADQAKAC4AZABsAC0AYQByAGUAYQAgAHsADQAKACAAIAAgACAAYgBvAHIAZABlAHIAOgAgAHMAbwBsAGkAZAAgADEAcAB4ACAAIwBmADAAZgAyAGYAMgA7AA0ACgB9AA0ACgANAAoALgBwAHQAIAB7AA0ACgAgACAAIAAgAHAAYQBkAGQAaQBuAGcALQBiAG8AdAB0AG8AbQA6ACAAMgAwAHAAeAA7AA0ACgB9AA0ACgANAAoALgBwAHIAbwBkAHUAYwB0AC0AbgBhAG0AZQAgAHsADQAKACAAIAAgACAAZABpAHMAcABsAGEAeQA6ACAAaQBuAGwAaQBuAGUAOwANAAoAIAAgACAAIABwAGEAZABkAGkAbgBnAC0AbABlAGYAdAA6ACAAMQAwAHAAeAA7AA0ACgB9AA0ACgANAAoALgBoAHQALQBjAG8AbABvAHIAIAB7AA0ACgAgACAAIAAgAGMAbwBsAG8AcgA6ACAAIwA1ADYANQA5ADUAOQA7AA0ACgB9AA0ACgA8AC8AcwB0AHkAbABlAD4ADQAKADwALwBoAGUAYQBkAD4ADQAKADwAYgBvAGQAeQAgAGIAZwBjAG8AbABvAHIAPQAiACMAZgBmAGYAZgBmAGYAIgAgAHQAZQB4AHQAPQAiACMAMAAwADAAMAAwADAAIgAgAGwAaQBuAGsAPQAiACMAMAAwAGIAZgBmAGYAIgA+AA0ACgA8AGgAMQAgAHMAdAB5AGwAZQA9ACIAcABhAGQAZABpAG4AZwAtAHQAbwBwADoAIAAyADAAcAB4ADsAIgA+AKIw3jC+MPMw6GyHZWVcdGs8AC8AaAAxAD4APABiAHIAPgA="
    Private Const EncodedText103 As String = "ZABhAHQAYQAtAGEALQBoAGkAcgBlAHMAPQA="
    Private Const EncodedText104 As String = "ZABhAHQAYQAtAHMAcgBjAA=="
    Private Const EncodedText105 As String = "cwByAGMAPQAiAA=="
    Private Const EncodedText106 As String = "bgBvAC0AaQBtAGcALQBzAG0A"
    Private Const EncodedText107 As String = "PABpAG0AZwAgAHMAcgBjAD0AIgBkAGEAdABhADoAaQBtAGEAZwBlAC8AZwBpAGYAOwBiAGEAcwBlADYANAAsAA=="
    Private Const EncodedText108 As String = "PABpAG0AZwAgAHMAcgBjAD0AIgBkAGEAdABhADoAaQBtAGEAZwBlAC8AagBwAGUAZwA7AGIAYQBzAGUANgA0ACwA"
    Private Const EncodedText109 As String = "PABpAG0AZwAgAHMAcgBjAD0AIgBkAGEAdABhADoAaQBtAGEAZwBlAC8AcABuAGcAOwBiAGEAcwBlADYANAAsAA=="
    Private Const EncodedText110 As String = "PAB1AGwAPgA8AGwAaQA+ADwAaAA0ACAAYwBsAGEAcwBzAD0AIgBoAHQALQBjAG8AbABvAHIAIgA+AOhsh2XlZTwALwBoADQAPgA8AC8AbABpAD4APABsAGkAPgA8AGgAMgAgAGMAbABhAHMAcwA9ACIAaAB0AC0AYwBvAGwAbwByACIAPgA="
    Private Const EncodedText111 As String = "PAB1AGwAPgA8AGwAaQA+ADwAaAA0ACAAYwBsAGEAcwBzAD0AIgBoAHQALQBjAG8AbABvAHIAIgA+AAhUCIo8AC8AaAA0AD4APAAvAGwAaQA+ADwAbABpAD4APABoADIAIABjAGwAYQBzAHMAPQAiAGgAdAAtAGMAbwBsAG8AcgAiAD4A"
    Private Const EncodedText112 As String = "hlE8AC8AaAAyAD4APAAvAGwAaQA+ADwALwB1AGwAPgA="
    Private Const EncodedText113 As String = "WwBlXHRr44mQZ10AT1VMmEwwenYfdVcwfjBXMF8wAjA="
    Private Const EncodedText114 As String = "WwBIAFQATQBMAPpRm1JdADFZV2VXMH4wVzBfMAIw"
    Private Const EncodedText115 As String = "WwBIAFQATQBMAPpRm1JdAE9VTJhMMHp2H3VXMH4wVzBfMAIw"
    Private Const EncodedText116 As String = "WwBDAFMAVgD6UZtSXQAxWVdlVzB+MFcwXzACMA=="
    Private Const EncodedText117 As String = "WwBDAFMAVgD6UZtSXQBPVUyYTDB6dh91VzB+MFcwXzACMA=="
    Private Const EncodedText118 As String = "WwBUAEUAWABUAPpRm1JdADFZV2VXMH4wVzBfMAIw"
    Private Const EncodedText119 As String = "WwBUAEUAWABUAPpRm1JdAE9VTJhMMHp2H3VXMH4wVzBfMAIw"
    ''' <summary>
    ''' This is the last of the numbered Private values. The two Friend constants below sit outside
    ''' this set.
    ''' </summary>
    Private Const EncodedText120 As String = "DDAxAC4A6GyHZWVcdGt4MA0wkjC8YlcwZjDobIdlZVx0azt1YpeSMGiIOnlXMGYwTzBgMFUwRDACMA=="

    ''' <summary>
    ''' These are Friend, not Private, so any code in the same assembly can read them. A change here
    ''' can reach beyond this form.
    ''' </summary>
    Friend Const EncodedTokenA As String = "!A3BZMSR#ED#7RMG"
    ''' <summary>
    ''' Unlike the Private values, this constant and EncodedTokenA contain characters such as '#',
    ''' '&amp;', '(' and '!' that are not in the Base64 alphabet, so they are not Base64 text in the
    ''' sense of the note at the top of the region. Because they are Const, their text is built into
    ''' every place in the assembly that uses them, so after a change the whole assembly has to be
    ''' rebuilt.
    ''' </summary>
    Friend Const EncodedTokenB As String = "G7CZY#KH&1BOE(A<"

#End Region

#Region " 変数 "

    '変数
    Friend _bridge As HistoryStore
    ''' <summary>
    ''' Reference fields start as Nothing until something assigns them, and the constructor shown
    ''' here never sets them, so a reader cannot assume they are filled.
    ''' </summary>
    Friend _exportOptions As ExportOptions

    '構造体
    Private _formState As DownloadOptions
    ''' <summary>
    ''' An array field starts as Nothing, not as an empty array, so code that reads it before the
    ''' first fill has to handle Nothing.
    ''' </summary>
    Private _pageEntries() As OrderRecord

#End Region

    ''' <summary>
    ''' 必要なデザイナー変数です。
    ''' </summary>
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' ボタン
    ''' </summary>
    Friend WithEvents ButtonPath As Button
    ''' <summary>
    ''' WebView
    ''' </summary>
    Friend WithEvents WebView As Microsoft.Web.WebView2.WinForms.WebView2
    ''' <summary>
    ''' ボタン
    ''' </summary>
    Friend WithEvents ButtonHistoryGo As Button
    ''' <summary>
    ''' テキスト
    ''' </summary>
    Friend WithEvents TextBoxPath As TextBox
    ''' <summary>
    ''' ボタン
    ''' </summary>
    Friend WithEvents ButtonHistorySave As Button
    ''' <summary>
    ''' グループ
    ''' </summary>
    Friend WithEvents GroupBoxSaveType As GroupBox
    ''' <summary>
    ''' ラジオ
    ''' </summary>
    Friend WithEvents RadioButtonSaveTypeHTML As RadioButton
    ''' <summary>
    ''' ラジオ
    ''' </summary>
    Friend WithEvents RadioButtonSaveTypeTEXT As RadioButton
    ''' <summary>
    ''' ラジオ
    ''' </summary>
    Friend WithEvents RadioButtonSaveTypeCSV As RadioButton
    ''' <summary>
    ''' ボタン
    ''' </summary>
    Friend WithEvents ButtonFolderOpen As Button
    ''' <summary>
    ''' ラベル
    ''' </summary>
    Friend WithEvents LabelOutPutResult As Label

    ''' <summary>
    ''' InitializeComponent has to run first. Until it does, the WithEvents control fields are
    ''' Nothing and their Handles bindings are not attached, so no control can be used before this
    ''' call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
