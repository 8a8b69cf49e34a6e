''' <summary>
''' Holds public integer constants: one for file assignment, one for each estimate heading field and
''' one for each estimate detail field. The module has no state or methods of its own. Other code
''' reads these values by name, so a value changed here applies wherever that constant is used.
''' </summary>
Module ModKeyInput
    '// ファイルの割り当て
    Public Const MLMIT_FILEINFO As Integer = 100           'ファイルの割り当て

    '// 見出し情報
    Public Const MLMIT_NO As Integer = 20                 'No.
    Public Const MLMIT_ATENA As Integer = 100             '宛先名称     
    Public Const MLMIT_KEISHO As Integer = 10             '敬称
    Public Const MLMIT_ATENAYUBIN As Integer = 20         '宛先郵便番号 
    Public Const MLMIT_ATENAADR As Integer = 100           '宛先住所     
    Public Const MLMIT_ATENAEIGYO As Integer = 100         '宛先営業所   
    Public Const MLMIT_ATENATANTO As Integer = 20          '宛先担当者   
    Public Const MLMIT_KENMEI As Integer = 100            '件名         
    Public Const MLMIT_BASHO As Integer = 100              '場所         
    Public Const MLMIT_GAIYO As Integer = 100            '概要         
    Public Const MLMIT_KOJIKIKAN As Integer = 100           '工事期間    
    ''' <summary>
    ''' MLMIT_JYOKEN and MLMIT_BIKO are the only constants set to 200, the largest value in the
    ''' module.
    ''' </summary>
    Public Const MLMIT_JYOKEN As Integer = 200              '条件        
    Public Const MLMIT_YUKOKIKAN As Integer = 100          '有効期間    
    Public Const MLMIT_BIKO As Integer = 200              '備考         
    ''' <summary>
    ''' The constants from here through MLMIT_TANTOEMAIL have no inline labels, and their values
    ''' range from 10 to 100.
    ''' </summary>
    Public Const MLMIT_CORPNAME As Integer = 100
    Public Const MLMIT_CORPEIGYO As Integer = 100
    Public Const MLMIT_CORPYUBIN As Integer = 10
    Public Const MLMIT_CORPADR As Integer = 100
    Public Const MLMIT_CORPTEL As Integer = 20
    Public Const MLMIT_CORPFAX As Integer = 20
    Public Const MLMIT_CORPURL As Integer = 50
    Public Const MLMIT_CORPEMAIL As Integer = 50
    Public Const MLMIT_TANTONAME As Integer = 20
    Public Const MLMIT_TANTOTEL As Integer = 20
    Public Const MLMIT_TANTOFAX As Integer = 20
    Public Const MLMIT_TANTOEMAIL As Integer = 50
    Public Const MLMIT_KOZA As Integer = 100	'// 口座      


    '// 見積明細　項目名
    Public Const MLMITM_MEISHO As Integer = 100     'meisho
    Public Const MLMITM_KIKAKU As Integer = 100         'kikaku
    Public Const MLMITM_UNIT As Integer = 10         'unit
    Public Const MLMITM_BIKO As Integer = 100            'biko

End Module
