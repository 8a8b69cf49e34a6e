''' <summary>
''' Holds shared constants: Excel-style alignment and underline codes, an oval shape code, four
''' KAISEINENDO codes and three SEIBIKYOKU codes, with enums that give some of these values by name.
''' </summary>
Module ModVariable
    '****************************************************************************
    '*設計メモ（プレフィックス）
    '*str…：string型　int…：整数型　dou…：double型　dec…：decimal型　byte…：バイト型 
    '*lng…：long型　obj…：オブジェクト型　bool…：boolean型　 date…：date型  
    '*****************************************************************************
    Public Const xlCenter = -4108       '中央寄せ
    Public Const xlRight = -4152        '右寄せ
    Public Const xlLeft = -4131         '左寄せ
    Public Const xlUnderlineStyleNone = -4142 '下線（なし）
    Public Const xlUnderlineStyleSingle = 2 '下線（一重線）
    ''' <summary>
    ''' Only the no-underline value has an enum member, and it takes its value from the constant
    ''' above, so the two always match.
    ''' </summary>
    Public Enum XlUnderlineStyle
        xlUnderlineStyleNone = ModVariable.xlUnderlineStyleNone
    End Enum
    Public Const msoShapeOval = 9     '楕円


    ''' <summary>
    ''' Values rise by one in declaration order, from 8 to 11.
    ''' </summary>
    Public Const KAISEINENDO_H24 As Integer = 8
    Public Const KAISEINENDO_H27 As Integer = 9
    Public Const KAISEINENDO_H28 As Integer = 10
    Public Const KAISEINENDO_H2811 As Integer = 11

    Public Const SEIBIKYOKU_KKS As Integer = 1
    Public Const SEIBIKYOKU_CHIHO As Integer = 2
    Public Const SEIBIKYOKU_TODO As Integer = 3
    ''' <summary>
    ''' Each member takes its value from a constant above, e.g. Kantou equals SEIBIKYOKU_CHIHO,
    ''' which is 2.
    ''' </summary>
    Public Enum SEIBIKYOKU
        Honbu = SEIBIKYOKU_KKS
        Kantou = SEIBIKYOKU_CHIHO
        Kensetsu = SEIBIKYOKU_TODO
    End Enum

End Module
