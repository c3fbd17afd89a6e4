''' <summary>
''' 印字明細ラジオボタン群(gudtラジオボックス項目Data の番号)
''' </summary>
Public Enum eラジオボタン印字項目
    品種 = 1
End Enum
