''' <summary>
''' Builds a printable HTML report of the active drawing's layers and shows it in the WebWin
''' browser, with a grid (FldGrd) that picks which columns appear and what their titles are. Data
''' flows one way: CollectLayerData reads the layer table into LayDat, then ReportGenerate sorts a
''' view of LayDat by SrtStr, writes HTML to TmpHtm and navigates WebWin to that file. Nearly every
''' option change, sort request or grid edit repeats that pair of calls, and IsInit stops them while
''' Load is still filling controls. Settings are read from the registry on load and written back on
''' close, using the same keys. The toolbar handlers then print, save, copy or export whatever page
''' WebWin is showing.
''' </summary>
Public Class LayReport

    ''' <summary>
    ''' True only while MainForm_Load fills the controls. The change handlers check it, so setting
    ''' initial values does not start a rebuild before the grid rows and LayDat exist.
    ''' </summary>
    Dim IsInit As Boolean = False
    ''' <summary>
    ''' DataView sort expression that ReportGenerate applies. It starts as "Name ASC" to match
    ''' Sp1Val's default of "Name", and SrtPrc_Click replaces it.
    ''' </summary>
    Dim SrtStr As String = "Name ASC"
    ''' <summary>
    ''' Registry value group for this report's own settings. ShoHlp_Click also passes it as the help
    ''' topic.
    ''' </summary>
    Dim ObjKey As String = "LayTblRep"
    ''' <summary>
    ''' Rebuilt from scratch by every CollectLayerData call. ReportGenerate only reads it, through
    ''' its DefaultView.
    ''' </summary>
    Dim LayDat As New DataTable
    ''' <summary>
    ''' A fixed file name in the temp folder. Each report overwrites it, the Save button copies it,
    ''' and FormClosing deletes it.
    ''' </summary>
    Dim TmpHtm As String = IO.Path.GetTempPath & "tempfile.htm"
    ''' <summary>
    ''' Column order of the report, and the set of field names. Each name is used as the LayDat
    ''' column name, as the "Name:" label in FldGrd column 0, as a sort choice, and as the prefix of
    ''' the registry keys "&lt;name&gt;Val" and "&lt;name&gt;Txt".
    ''' </summary>
    Dim HdrLst As New List(Of String) From {"Status", "Name", "Off", "Frozen", "Locked", "Color", "Linetype", "Lineweight", "Transparency", "PlotStyle", "Plot", "NewVP", "Description"}

    ''' <summary>
    ''' The strings from here down are base64 PNG payloads that ReportGenerate places in img data
    ''' URIs. For each Boolean field it picks the ...Tru or ...Fal string from the row value
    ''' whenever UseTxt is unchecked.
    ''' </summary>
    Dim FrzFal As String = "iVBORw0KGgoAAAANSUhEUgAAAA0AAAANCAIAAAD9iXMrAAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAgY0hSTQAAeiYAAICEAAD6AAAAgOgAAHUwAADqYAAAOpgAABdwnLpRPAAAAgNJREFUKFNj/PGn/u/nZ1wCs+4+Kcnf4Lj1sjgDGCQYnEg3OmJhvuL+zTAhllcMv/7WPX7X2LVzgVXHtu5t00/drP74NvXklaKODV3RU6a3ray/czXg4107hv///7dvXxg1e/Wl+7U/Pmd+/5Dy7V3c19eRX14Enb2QMHVD2bo9qUA1DMfu9Vl3br94v+7Hl+zvH9O+vUv49jry64vgL099Pz9yP306PHry1P1Hohgm7p3XtX0mRNH39wnf3kR/fRH65Zn/50cen+47fbxjvXFPwqxNhQwpi9acul3341P6t/dJX9/EfH0V9uVZwOfHnp8eOH+8Y/vhltmRQ74MaacZgPjjh6zvH5K/vo39+iriy/PAz0+8Pz10+XTX7uMti/fXjV5c0IeqO3m9HOj2b68jvj4P+vzU59NDt0/37D/etvxww/j9VZ1De11A6pw7lnRt6gd7MPjzE7/PD90/3XP4eNvqw02T91f13l3SaF2Q2zI7geHomWSNmp3nr2Qgu/3jTdP3V/XfXdY8ud/Wom7R4S16oPADeidiyvyz52M/PQA6y+bDLfMP1wzeXdY6sd8urKc3uqsRFH5fX4UfPhGbMG2yZfPq9hU1R44Gv7pieviAR+vCfIu6xUBFc5f5vzouyPD2SeiDGwFAHUAHJE6bBHIyGAHdtHCZJ1D83G6NJweFAcL8Q7KYJX1JAAAAAElFTkSuQmCC"
    Dim FrzTru As String = "iVBORw0KGgoAAAANSUhEUgAAAA0AAAANCAIAAAD9iXMrAAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAgY0hSTQAAeiYAAICEAAD6AAAAgOgAAHUwAADqYAAAOpgAABdwnLpRPAAAAShJREFUKFNj/P///8fPPybM2s/MzCQpzmesJ2egLX3h6tOzlx49f/np799/BWmO/LwcDEB1T1986Jq25+Dxm0UN6zLKVzgETwSSQDZQBCgOlAWqAakDgs6pu3tn7F2x4cyRU3d//voDJIFsoAhQHKKA4dv3X0dP38uqXHn/4RsgX0S7vKhhLZAEsoEiQHGgLFANw9lLj9sn7zp3+XFt55bXbz9Xt28GqgCSQDZQBCgOlAWqYahq3+wSNvnR03cS+lW9M/cBFR04dhtIAtlAEaA4UBaohgHoWKDXgBITZoMUXbv13Ct6KpCEiwBlgWpA5pl5duMxDygLMo9Y92H6d+q8g1j8S2z4kRAfHz59X7/9YnP/jjnLjp2/8gSoE0gC2UARoDhQFigCADbobrB3kgxtAAAAAElFTkSuQmCC"
    Dim LokFal As String = "iVBORw0KGgoAAAANSUhEUgAAAA4AAAAOCAIAAACQKrqGAAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAgY0hSTQAAeiYAAICEAAD6AAAAgOgAAHUwAADqYAAAOpgAABdwnLpRPAAAAahJREFUKFNj/P///9v3H85cXnrjeg4DGCipFGiqZKnIq0K4CPDw6cO5K3x2Hsz4+/vNx29v//8/9vRp1tyVwrcf3ASaggwYjp2bvnFH4O8fd2YsFJowg6G+R/jLt4D//4JWbMpCV7pyixZQaNIChkMnVwEZl2/cnrnE8ObhkvI2tn3HjrRPS26bbDhrRcndR08ZIErTihjgZrROFn1+cX1BLcPUhUIvX5q/fF2xfkd8yxQRqNLMMiG40v45AY+ObYNoXrhKbvd+/rwKxvoOZqjS/BpViNKlG+c3T5IG+gzobrDA7VevzKasWllazwRSCjRg665miNIpCzV37MtdtUV08/Y4sMCOi1eDgabmVTIinAhR2jtTFEh+/Xni/7/7P74aHTjM8OOrKtBUoHHoSrtnSgGN2bSDAYgOHgWp+/3PDGgqFqUd0yX//z8DVL1nJ8P7DwpAxv9/rkBT60tZ0U3tmiEBMfXEAQawOuv//yP3n2BYsC4cQ+l08f//d126EHDxLMPvn8Z7DjDMX8XQP9f3+p376EqBftq6VwLoMgjqmeW9cfcWiI8BeaGS6tXyvkYAAAAASUVORK5CYII="
    Dim LokTru As String = "iVBORw0KGgoAAAANSUhEUgAAAA4AAAAOCAIAAACQKrqGAAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAgY0hSTQAAeiYAAICEAAD6AAAAgOgAAHUwAADqYAAAOpgAABdwnLpRPAAAAahJREFUKFNj/P//PwMG2HHo4pVbTxiYGH/9+uNsqW2urwxSAlSKBhasPVjdt+rGs6/nH31dd+Z13sSdZ6/cB5mIpg5oXlnXitdf/1tFtev71XQsPrrq+NOU2gVYlNb0rbzz9H1C0+qu2VuA0tqepdvPPrWL7cSiNKt+7tsvv1zTJ0Ns0/atOXnjlWVk25rtJ9AdEJY/Zf/198rulWcu30sonWYV2br92A3D4Mbq3uUoSk9duuua2Ln/GkhpcvWcTfsuTFm2N6Zs9s3Hr9Rd81GUds/e4prUvf7EE/+cKacu3QM64OG7P0evPO1btV3SKgNFaXbjwlXbT0aVzirvW/fv3/8Dl19Wz9id1bXxyLlFIqbpKEoNA2qAJt18+GbzoauxDaui6lYWTNo7fce1y7eXoCvV96m4+vL3zE0XPLKnh1UuqVt4umPdtUX7zzVOm5xa3Y9iqp53xaWn3+duuZDYubls9pFpW0+sPno8p3OpUWjLoTO30ZXuOPN4zpbzBVN3bD2+qX72RqCi4Nwpq7efxBIFBv41QGe5pPSahdfGls5cte0EPOYB9cim1YmL2C0AAAAASUVORK5CYII="
    Dim OffFal As String = "iVBORw0KGgoAAAANSUhEUgAAAAkAAAAOCAIAAABy9qH/AAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAgY0hSTQAAeiYAAICEAAD6AAAAgOgAAHUwAADqYAAAOpgAABdwnLpRPAAAAUlJREFUKFNj/P//PwMDw/vXJz++ufD18wNOHjleQR1RSVugIANQ7t2LAyd3GN844fToSviNU967VqqfPtT+//9fhi8fLp/bpf35Vcu/P6f+/3/07+/VL+/mHtxoff74BIYrx1Ne3sv7//8+0AAY+PzhxdSVs3QYzu21/vFxFtAEJLn/v38e373WjuHs/sh3Txr///+AJPf3y4c1a+bqMTx/uPX8fuc/P4/B5f79e3ztTO7uDdlAd/47f6Tk+b3W///fg6V/f363busK/x/f34P88P7N1VN7fP/+PgeWe3bjfOnpwxNB/gbiP7+/zl4z5fDpuYdOzT10clbn9M5nj05D5YBU17QJQPLgvvub1i6PzKmB2A3SBwReSV1Vzavbe3ZX1LSa+FWhyNX0rn769O2mjUcmTu6PzOtHkQNy2icu1LcJCkmuhnsGAN9dKkoMs6R2AAAAAElFTkSuQmCC"
    Dim OffTru As String = "iVBORw0KGgoAAAANSUhEUgAAAAkAAAAOCAIAAABy9qH/AAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAgY0hSTQAAeiYAAICEAAD6AAAAgOgAAHUwAADqYAAAOpgAABdwnLpRPAAAAW9JREFUKFNj/P//PwMDw+SV+5+8+vDp8w8xIR5tJckwNxOgIANQrn7O9onrTi46eHPB4VsTtp7N6V/TMG0DSM/U1ft7Vx8/9vDrsYdf1px9MnvfpSm7L2f2rpq74TBD8cT1h26/B6oCgg3nn0/afmn6nvNTd1/2L5rKEF+/5OTjb0CJey8/rj/3rGvjhRl7Liw8fMsivp0ho2vF2vOPtl55vvHik0XH7rWtP9O/9fTMfVe98iczrN53tnL+rpVn7y06fnPirgtNa4/1bj1TPHtHXO1chj9//9XP3TZx19mp+y60bTpet/Jw99bTzll9z99+BPlhw8Hz6ZPWdm0/UbpkX8em46FNC/O6loP8AMTvP38LrJrduPFQwcJdnZuP22X27D97EyoHpALypwLJg/vub1q73NCnAuIlkD4g8Erqqmpe3d6zu6Km1cSvCkWupnf106dvN208MnFyf2ReP4ockNM+caG+TVBIcjVEAggAhO4NVe9BiOsAAAAASUVORK5CYII="
    Dim PltFal As String = "iVBORw0KGgoAAAANSUhEUgAAAA0AAAAOCAIAAAB7HQGFAAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAgY0hSTQAAeiYAAICEAAD6AAAAgOgAAHUwAADqYAAAOpgAABdwnLpRPAAAAiRJREFUKFNj/P//PwMYnDt//fjJy0+fvRQW4isuiAeLPWNg+MnAAFTAygBUd/bctSnTVy5asvn2nUf///9ds27bjl3b/v8Hsq//83f4z8j4vzGXoaS8D6YCqOVv39Et//+/nzKj5///a7/DXH8zM/5ryvz//zbDk6evcgs6gUoWHvzUt/Xlgqubjj3cf/vuzmfett9Ymf/Upv7/f+P//2cgeydMWdnZM+/cg0+NKx78/Hmv7WDPx0TfD2wsPyoTgVb////k//9PIHVAkFPY8uPHq8WHr+2/eu5usvtLTtbTfnYLl02aPmfK//8fQX4FK/u1bOXa81eOPn17+XlO6EMe9ruJfhu2zD56ctexcxfL6yZA1P1MTitcunbVyrXTLyT63OTnOORpuWLD7GXrV7Z0TQXKbt91NDm9gQGo6OT543//Xt0b6XpJiPN0qOvB4+uevrx68/6dl2/f3nrwfNPWI/HJtQylFcXb9288UxBzSpT7gI/N+49nP3+9s/PggarGiQEh+QWVk/yC8pev3M7Q2lG6Lyf6oATPuVjP95/OTl0wKyWjMDy6YPrC43uP3L1642FyehPIfUsinHdJ8+0LdHr+6sS8VctSs+v2Hr4IDHBIOHz68gtoXlXtZIatMvyrHfTbu0orqotTs0vDo/PDIos3bz974dKDCZOXABV19q87feEJ0L93//+/9///0///PwADCGIMUBqI2npX79x/DSICAJlQaabEKWoFAAAAAElFTkSuQmCC"
    Dim PltTru As String = "iVBORw0KGgoAAAANSUhEUgAAAA0AAAAOCAIAAAB7HQGFAAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAgY0hSTQAAeiYAAICEAAD6AAAAgOgAAHUwAADqYAAAOpgAABdwnLpRPAAAAaJJREFUKFNdkfsvgmEUx/MP2Pxfxsb4wS82GbOxmrQ30VayFi26uGWE2BSWouRtWmVNKtJSSTfpMrnTawvLcl5PC52dnec55/s5Z8+lplQqUX7Me3bhdJ1ns7d1dbXM/nZU/DXgTr2hqVmNam03GktBqt7AtToLbP4aZQCbqBAgCA9NEJmsiWouk73ro49BddlGCPXP8jPcGPa7TwLbeuu/eZBIpjRCkdKTeKctPBYKH/UqKUTWsKyag7yzZxQ0mAdTd9JuVzrR1StiDinYXAWiKWiZVxrszvBl5vPl9S10kdw/8IikaoPZY3PG6Ji0zDU00UQzezzByvqmhYZNt3XwueNq8ZxxYGgOiD38iNrNpQBktkeLxS+oYrwl2aJ5dcsRTz0Fore5ByKSzO0YHe1UDsnNLB/j1ghCb+6Il3xBt+9isGUg0QfJuK4xlTlAXd5U7p7A+CoQULPFEQ+Gr6ndI+T5UAk8dvXAk+gbWzlmW7DyIvm3TwDYHDl5XzSA9BYGxOZWxq7p1OdPSuRrkI5Naj2+TPldqn4JtQnEm7g1hKRvUDaEVRiCFjYAAAAASUVORK5CYII="
    Dim StaFal As String = "iVBORw0KGgoAAAANSUhEUgAAABAAAAAJCAIAAAC0SDtlAAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAgY0hSTQAAeiYAAICEAAD6AAAAgOgAAHUwAADqYAAAOpgAABdwnLpRPAAAAJlJREFUKFNtkDEOwyAMRcP9r9QRMnIGChIoqEMUAQMg0V9ctSTkjfZ/Noa11pYJFBljc/1TQe9CrTWlFGPMOc/dk0DR4zheHWstnBDCqP2FUgpFnXOIjoza8uhIKTGGps4opYwxz853w7qupGEJuDhIb9umtRZCnG4YNe89NDwPayEgiomc85tf+mn7vo9ROv1GoAZpNHX8pTfVpWggmB2sCwAAAABJRU5ErkJggg=="
    Dim StaTru As String = "iVBORw0KGgoAAAANSUhEUgAAABAAAAAJCAIAAAC0SDtlAAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAgY0hSTQAAeiYAAICEAAD6AAAAgOgAAHUwAADqYAAAOpgAABdwnLpRPAAAAOtJREFUKFNj/P//PwMS+PrzD5D3+v13BQleZHEEG6gBAr78+A1Ebz5+v/nk/YkbL45de3H5wQe4LJzBAFf64fOP648/HL/xZu+FJ+uP3QWiBbuvXbj/6fC1p8jaQBo+ff0FRJcefoQoXbjnOlApMkLWxuCfUgdEpe3zgHogpmKinvVXZ265NHHT1QkbL4FsAIK0yi6Itt0XngIRXM/CHdfn77o6fdvlFfvvzF9/JK58GlQDprblh+/N2X1r4Z5b647cWbgJqHSqb0p9cmknigY0bTvPPAIpLZvql9IAVAqRxaIBWRvQnXClEHEAc788kXTLUc4AAAAASUVORK5CYII="
    Dim VpfFal As String = "iVBORw0KGgoAAAANSUhEUgAAAA4AAAAOCAIAAACQKrqGAAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAgY0hSTQAAeiYAAICEAAD6AAAAgOgAAHUwAADqYAAAOpgAABdwnLpRPAAAAAlwSFlzAAAOwwAADsMBx2+oZAAAAalJREFUKFNj/P///4dXCVc/T332tNdX7/7mS4pActNFeWmZUn3WYB65HQwwwPj+ZTyQfe6xxPEn+f+/b7eRO37kkSUjp6e1aJ2JzGOgFFw145E7X35+aFbieXzng4S80EdBrl/vvrI8esenIvj6/htONomJ1srcEHOZPYLZL77K4mK5ZKL4VpDzOyvDD16WL6Kcb6+9lv7M6PH++TwdFQ+IUiagy4D2ygt9Ymf68f/fr///fv//+4uN8Ss/0+srD9+6SW5HuHXVwUZRlsc68j+4mL//+/eL4e+v/39//v/z6ycj39WXMi8/89TOl0aYCvTHu6+s//7+BKn7A1IHVP3uBz9QHGjqrRUlQARyADBcgP4F+uPnr39gRSD049e/Rx+EgeI7n7nBHcACDD9R1gJFwW/nX6jICbzl+3v/I4Pyo0/CqiIfWP6Ws0lPhytlAoazqcxjYLicfFWx6qLTjU9aq6+4nXpTc/8ls5H4dZ0/DgilkBAGhp8KR1e2yQKgP4CkMns7xDx+9dNwpQzAiEUGquHdaCIQLlCcCaGJEIsRqANZjVpEDy4tAGaj8cPb8DJ6AAAAAElFTkSuQmCC"
    Dim VpfTru As String = "iVBORw0KGgoAAAANSUhEUgAAAA0AAAANCAIAAAD9iXMrAAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAgY0hSTQAAeiYAAICEAAD6AAAAgOgAAHUwAADqYAAAOpgAABdwnLpRPAAAAAlwSFlzAAAOwwAADsMBx2+oZAAAAW5JREFUKFNj/P///4t3X7Ydu8HKwvzj159UP9PZm05zsLH8/vPXy0pDQoiHAQyYINT528/YWJhOXXs8b+tZIAlkA0UgUgh1QE3vPn1TlhHWVBA9fe0RkASygSJww4BKGYH2Tlh19Mz1J+JCPL253m8/fhPm5yqevPXluy8mmjIFYdYQ8xgLJmzeevxGQZiNvaHilDXHYj2MFu84lxNidfD8/QmrjiAsnr3p1Jaj14Gmrtx7CUiqhncDyVVgNlAcKLvv7F2gILOyud/ktcfYWVkcjJQmrDzib6e14eBVHxtNoLb6ubsFeDjV5UWBGkDu61l++MyNJ1ryYnVJzuduPTNSk2qat/faw1cmGjIlkbZAq9UiekDhAuH42WpVTN/RPH8vkASy4eKIcLn56I2sKP+xKw/WHbwS52F079k7IBsoAhSH+4MFwrLWV4AwAu21QaHAxCglwo8czgxA98EBxLOYACgO8gdcH9C9KGYgcQDFx8zxuWdJEgAAAABJRU5ErkJggg=="

    ''' <summary>
    ''' Does nothing but write a message to the active editor. Load calls it once, before the first
    ''' data collection.
    ''' </summary>
    Private Sub CollectLayerStates()
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "Function Currently Unsupported on BricsCAD !!!", True)
    End Sub

    ''' <summary>
    ''' Refills LayDat with one row per layer of the active drawing, one column per HdrLst name
    ''' (Color holds the colour name) plus ColorName and ColorOLE for the swatch. Xref layers come
    ''' only with IncXrf, and with IncVis only layers that are on and thawed.
    ''' </summary>
    Private Sub CollectLayerData()
        ' Starting from a new table means no row or column from the last run survives. The sort
        ' lives in SrtStr, not on the table, and ReportGenerate applies it again.
        LayDat = New DataTable
        For Each FldNam As String In HdrLst
            Select Case FldNam
                ' Storing these as Boolean lets the DataView sort them and lets the "= True" tests
                ' in ReportGenerate compare them directly.
                Case "Status", "Off", "Frozen", "Locked", "Plot", "NewVP"
                    LayDat.Columns.Add(FldNam, GetType(Boolean))
                Case "Lineweight"
                    LayDat.Columns.Add(FldNam, GetType(Integer))
                Case Else
                    LayDat.Columns.Add(FldNam, GetType(String))
            End Select
        Next
        ' These two columns are not in HdrLst, so they never get their own report column or grid
        ' row. The "Color" column holds the same name, so sorting on "Color" orders rows by colour
        ' name, while ReportGenerate draws the cell from ColorName and ColorOLE.
        LayDat.Columns.Add("ColorName", GetType(String))
        LayDat.Columns.Add("ColorOLE", GetType(Integer))
        Dim ActDbs As Teigha.DatabaseServices.Database = SupExtDatabase.ActDbs()
        Using ActTrn As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
            Dim LayTbl As Teigha.DatabaseServices.LayerTable = ActTrn.GetObject(ActDbs.LayerTableId, Teigha.DatabaseServices.OpenMode.ForWrite)
            ' Fills in the usage flags that LayRec.IsUsed reads for the Status column. It runs on
            ' the table opened for write, before the loop reads any record.
            LayTbl.GenerateUsageData()
            For Each LayId As Teigha.DatabaseServices.ObjectId In LayTbl
                Dim LayRec As Teigha.DatabaseServices.LayerTableRecord = ActTrn.GetObject(LayId, Teigha.DatabaseServices.OpenMode.ForRead)
                ' Xref-dependent layers are skipped unless IncXrf is checked. When IncVis is
                ' checked, layers that are off or frozen are skipped too. Both tests run on every
                ' pass, so changing either checkbox needs this method to run again, not just
                ' ReportGenerate.
                If LayRec.IsDependent And Not IncXrf.Checked Then Continue For
                If IncVis.Checked And (LayRec.IsOff Or LayRec.IsFrozen) Then Continue For
                Dim LtpRec As Teigha.DatabaseServices.LinetypeTableRecord = ActTrn.GetObject(LayRec.LinetypeObjectId, Teigha.DatabaseServices.OpenMode.ForRead)
                Dim LayRow As DataRow = LayDat.NewRow
                LayRow("Status") = LayRec.IsUsed
                LayRow("Name") = LayRec.Name
                LayRow("Off") = LayRec.IsOff
                LayRow("Frozen") = LayRec.IsFrozen
                LayRow("Locked") = LayRec.IsLocked
                LayRow("Color") = LayRec.Color.ColorNameForDisplay
                LayRow("ColorName") = LayRec.Color.ColorNameForDisplay
                ' ToOle packs the colour into an Integer so it fits an Integer column.
                ' ReportGenerate converts it back to RGB text for the swatch.
                LayRow("ColorOLE") = System.Drawing.ColorTranslator.ToOle(LayRec.Color.ColorValue)
                LayRow("Linetype") = LtpRec.Name
                ' The enum is stored as its integer value. ReportGenerate turns it back into
                ' display text with WeightToString.
                LayRow("Lineweight") = CInt(LayRec.LineWeight)
                ' Alpha opacity becomes a percentage of transparency. Alpha 255 gives 100 - 100 =
                ' "0". Alpha 128 gives 100 - 50.2 = 49.8, which CInt rounds to "50". A
                ' transparency not set by alpha is shown as "0".
                LayRow("Transparency") = If(LayRec.Transparency.IsByAlpha, CStr(CInt(100 - LayRec.Transparency.Alpha / 255 * 100)), "0")
                LayRow("PlotStyle") = LayRec.PlotStyleName
                LayRow("Plot") = LayRec.IsPlottable
                LayRow("NewVP") = LayRec.ViewportVisibilityDefault
                LayRow("Description") = LayRec.Description
                LayDat.Rows.Add(LayRow)
            Next
            ' Commits the transaction that opened the layer table for write and generated the
            ' usage data.
            ActTrn.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Finds the FldGrd row whose column 0 reads "&lt;FldNam&gt;:" and returns its checkbox in
    ''' column 1. A name with no row gives False, so that column is left out. ReportGenerate calls
    ''' it for every field of every row, and FormClosing calls it to save the flags.
    ''' </summary>
    Private Function FieldStatus(ByVal FldNam As String) As Boolean
        Dim FldVal As Boolean = False
        For RowIdx As Short = 0 To FldGrd.RowCount - 1
            If FldGrd(0, RowIdx).Value = FldNam & ":" Then
                FldVal = CBool(FldGrd(1, RowIdx).Value)
                Exit For
            End If
        Next
        Return FldVal
    End Function

    ''' <summary>
    ''' Every piece of layer data or user text goes through here before it enters the HTML, so
    ''' characters such as &lt; and &amp; show as text. A Nothing value becomes an empty string.
    ''' </summary>
    Private Function HtmTxt(ByVal TxtVal As Object) As String
        Return System.Net.WebUtility.HtmlEncode(System.Convert.ToString(TxtVal))
    End Function

    ''' <summary>
    ''' Same row lookup as FieldStatus, but it returns the title in column 2. A name with no row
    ''' gives "".
    ''' </summary>
    Private Function FieldTitle(ByVal FldNam As String) As String
        Dim FldTxt As String = ""
        For RowIdx As Short = 0 To FldGrd.RowCount - 1
            If FldGrd(0, RowIdx).Value = FldNam & ":" Then
                FldTxt = CStr(FldGrd(2, RowIdx).Value)
                Exit For
            End If
        Next
        Return FldTxt
    End Function

    ''' <summary>
    ''' Moving the current cell to column 0 of the same row ends the edit of the clicked cell. That
    ''' commits the new value and fires CellValidated, which rebuilds the report straight away.
    ''' </summary>
    Private Sub FldGrd_CellContentClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles FldGrd.CellContentClick
        FldGrd.CurrentCell = FldGrd(0, FldGrd.CurrentCell.RowIndex)
    End Sub

    ''' <summary>
    ''' Runs after any grid cell is committed, for example a checkbox or title change. Once loading
    ''' is over, it recollects the data and redraws the report.
    ''' </summary>
    Private Sub FldGrd_CellValidated(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles FldGrd.CellValidated
        If Not IsInit Then
            CollectLayerData()
            ReportGenerate()
        End If
    End Sub

    ''' <summary>
    ''' Saves the shared HTML options under "AppGenSet" and this report's options under ObjKey.
    ''' MainForm_Load reads back exactly these keys.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmBrd", HtmBrd.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmFnt", HtmFnt.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmPad", HtmPad.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmSiz", HtmSiz.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "IncVis", IncVis.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "IncXrf", IncXrf.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "UseTxt", UseTxt.Checked)
        ' Each field's visibility flag and title are read from FldGrd. A field without a grid row
        ' would be saved as False and "".
        For Each FldNam As String In HdrLst
            SupExtRegistry.RegPutValue("ToolPac", ObjKey, FldNam & "Val", FieldStatus(FldNam))
            SupExtRegistry.RegPutValue("ToolPac", ObjKey, FldNam & "Txt", FieldTitle(FldNam))
        Next
        ' File.Delete does not throw when the file does not exist, so closing before any report
        ' was written still works.
        IO.File.Delete(TmpHtm)
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Every event raised while the controls below are filled is ignored until the single
        ' explicit rebuild at the end.
        IsInit = True
        For Each FntFam As FontFamily In FontFamily.Families
            HtmFnt.Items.Add(FntFam.Name)
        Next
        ' The stored values fall back to these defaults: no border, Arial, padding 2, size "2 (10
        ' pt)", and all filters off.
        HtmBrd.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "HtmBrd", False))
        HtmFnt.Text = CStr(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "HtmFnt", "Arial"))
        HtmPad.Text = CStr(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "HtmPad", "2"))
        HtmSiz.Text = CStr(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "HtmSiz", "2 (10 pt)"))
        IncVis.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "IncVis", False))
        IncXrf.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "IncXrf", False))
        UseTxt.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "UseTxt", False))
        ' Adds one grid row per HdrLst field, in HdrLst order. A field is visible by default and
        ' titled with its own name. The ":" in the label is the suffix that FieldStatus and
        ' FieldTitle search for.
        For Each FldNam As String In HdrLst
            Dim FldVal As Boolean = CBool(SupExtRegistry.RegGetValue("ToolPac", ObjKey, FldNam & "Val", True))
            Dim FldTxt As String = CStr(SupExtRegistry.RegGetValue("ToolPac", ObjKey, FldNam & "Txt", FldNam))
            FldGrd.Rows.Add(FldNam & ":", FldVal, FldTxt)
        Next
        ' Each sort combo starts with a blank entry, so a key level can be left unused.
        ' SrtPrc_Click skips blank levels.
        Sp1Val.Items.Add("")
        Sp2Val.Items.Add("")
        Sp3Val.Items.Add("")
        Sp1Val.Items.AddRange(HdrLst.ToArray())
        Sp2Val.Items.AddRange(HdrLst.ToArray())
        Sp3Val.Items.AddRange(HdrLst.ToArray())
        Sp1Val.Text = "Name"
        CollectLayerStates()
        ' The first report is built here, explicitly, because IsInit blocks the event handlers
        ' until the next line clears it.
        CollectLayerData()
        ReportGenerate()
        IsInit = False
    End Sub

    Private Sub Print_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Print.Click
        WebWin.ShowPrintDialog()
    End Sub

    ''' <summary>
    ''' Rows come from LayDat.DefaultView sorted by SrtStr. Header and cell cells appear only for
    ''' the fields that FieldStatus marks visible, in HdrLst order, so each header lines up with its
    ''' cells. The finished page is written to TmpHtm and loaded into WebWin before the method
    ''' returns.
    ''' </summary>
    Private Sub ReportGenerate()
        Using LayVew As DataView = LayDat.DefaultView
            ' SrtStr must name LayDat columns only. SrtPrc_Click builds it from the HdrLst names
            ' in the combos.
            LayVew.Sort = SrtStr
            ' Only the first character of HtmSiz is used as the HTML font size. For example, "2
            ' (10 pt)" gives size='2'.
            Dim FntOpn As String = "<font face='" & HtmFnt.Text & "' size='" & HtmSiz.Text.Substring(0, 1) & "'>"
            Dim FntCls As String = "</font>"
            Dim HdrOpn As String = "<th>" & FntOpn & "&nbsp;"
            Dim HdrCls As String = "&nbsp;" & FntCls & "</th>"
            Dim ImgOpn As String = "<td align='center'>&nbsp;<img border='0' src='data:image/png;base64,"
            Dim ImgCls As String = "'>&nbsp;</td>"
            Dim CtrOpn As String = "<td align='center'>" & FntOpn & "&nbsp;"
            Dim CelOpn As String = "<td>" & FntOpn & "&nbsp;"
            Dim CelCls As String = "&nbsp;" & FntCls & "</td>"
            ' Starts with a capacity of 100000 characters, but grows as needed for larger layer
            ' lists.
            Dim HtmStr As New System.Text.StringBuilder(100000)
            HtmStr.Append("<html><body>")
            HtmStr.Append("<div align='center'>")
            HtmStr.Append(FntOpn & "<b>Layer Report</b>" & FntCls & "<br>")
            If SupExtStrings.IsValid(StaLst.Text) Then
                HtmStr.Append(FntOpn & "<b>" & HtmTxt(StaLst.Text) & "</b>" & FntCls & "<br>")
            End If
            HtmStr.Append(FntOpn & "<b>" & HtmTxt(SupExtEditor.FullName(SupExtEditor.ActEdt())) & "</b>" & FntCls & "<br>")
            HtmStr.Append(FntOpn & Format(Now, "Long Date") & "  " & Format(Now, "Long Time") & FntCls & "<br>")
            HtmStr.Append("<p>")
            ' CInt(True) is -1 in Visual Basic, so Math.Abs turns a checked box into border='1'
            ' and an unchecked box into border='0'.
            HtmStr.Append("<table style='border-collapse: collapse' border='" & CStr(Math.Abs(CInt(HtmBrd.Checked))) & "' bordercolor='#000000' cellpadding='" & HtmPad.Text & "'>")
            HtmStr.Append("<tr>")
            For Each FldNam As String In HdrLst
                If FieldStatus(FldNam) Then
                    HtmStr.Append(HdrOpn & HtmTxt(FieldTitle(FldNam)) & HdrCls)
                End If
            Next
            HtmStr.Append("</tr>")
            ' LayVew indexes rows in sorted order, not in LayDat insertion order.
            For RowIdx As Integer = 0 To LayVew.Count - 1
                HtmStr.Append("<tr>")
                If FieldStatus("Status") Then
                    ' In text mode each Boolean cell becomes one character. Status shows "." when
                    ' the layer is used and "U" when it is not. Off, Frozen and Locked show "O",
                    ' "F" or "L" when set and "." otherwise.
                    If Not UseTxt.Checked Then
                        HtmStr.Append(ImgOpn & IIf(LayVew(RowIdx)("Status") = True, StaTru, StaFal) & ImgCls)
                    Else
                        HtmStr.Append(CtrOpn & IIf(LayVew(RowIdx)("Status") = True, ".", "U") & CelCls)
                    End If
                End If
                If FieldStatus("Name") Then
                    HtmStr.Append(CelOpn & HtmTxt(LayVew(RowIdx)("Name")) & CelCls)
                End If
                If FieldStatus("Off") Then
                    If Not UseTxt.Checked Then
                        HtmStr.Append(ImgOpn & IIf(LayVew(RowIdx)("Off") = True, OffTru, OffFal) & ImgCls)
                    Else
                        HtmStr.Append(CtrOpn & IIf(LayVew(RowIdx)("Off") = True, "O", ".") & CelCls)
                    End If
                End If
                If FieldStatus("Frozen") Then
                    If Not UseTxt.Checked Then
                        HtmStr.Append(ImgOpn & IIf(LayVew(RowIdx)("Frozen") = True, FrzTru, FrzFal) & ImgCls)
                    Else
                        HtmStr.Append(CtrOpn & IIf(LayVew(RowIdx)("Frozen") = True, "F", ".") & CelCls)
                    End If
                End If
                If FieldStatus("Locked") Then
                    If Not UseTxt.Checked Then
                        HtmStr.Append(ImgOpn & IIf(LayVew(RowIdx)("Locked") = True, LokTru, LokFal) & ImgCls)
                    Else
                        HtmStr.Append(CtrOpn & IIf(LayVew(RowIdx)("Locked") = True, "L", ".") & CelCls)
                    End If
                End If
                If FieldStatus("Color") Then
                    If Not UseTxt.Checked Then
                        ' In swatch mode the cell holds a Wingdings character tinted with the
                        ' layer colour, followed by the colour name. Rgb2Str turns the stored OLE
                        ' value back into the RGB(...) argument.
                        HtmStr.Append("<td>&nbsp;<font face='Wingdings' color=RGB(" & SupExtColorSys.Rgb2Str(CInt(LayVew(RowIdx)("ColorOLE"))) & ")>n</font>")
                        HtmStr.Append(FntOpn & "&nbsp;" & HtmTxt(LayVew(RowIdx)("ColorName")) & "&nbsp;" & FntCls & "</td>")
                    Else
                        HtmStr.Append(CelOpn & HtmTxt(LayVew(RowIdx)("ColorName")) & CelCls)
                    End If
                End If
                If FieldStatus("Linetype") Then
                    HtmStr.Append(CelOpn & HtmTxt(LayVew(RowIdx)("Linetype")) & CelCls)
                End If
                If FieldStatus("Lineweight") Then
                    ' The lineweight is not HTML-encoded. Its text comes from WeightToString, not
                    ' from the drawing.
                    HtmStr.Append(CelOpn & SupGenWeights.WeightToString(CSng(LayVew(RowIdx)("Lineweight")), -1, True) & CelCls)
                End If
                If FieldStatus("Transparency") Then
                    HtmStr.Append(CelOpn & HtmTxt(LayVew(RowIdx)("Transparency")) & CelCls)
                End If
                If FieldStatus("PlotStyle") Then
                    HtmStr.Append(CelOpn & HtmTxt(LayVew(RowIdx)("PlotStyle")) & CelCls)
                End If
                If FieldStatus("Plot") Then
                    If Not UseTxt.Checked Then
                        ' Plot is shown the other way round: the mark "N" or the false image marks
                        ' a layer that will not plot, while "." marks a plottable one.
                        HtmStr.Append(ImgOpn & IIf(LayVew(RowIdx)("Plot") = True, PltTru, PltFal) & ImgCls)
                    Else
                        HtmStr.Append(CtrOpn & IIf(LayVew(RowIdx)("Plot") = True, ".", "N") & CelCls)
                    End If
                End If
                If FieldStatus("NewVP") Then
                    If Not UseTxt.Checked Then
                        ' NewVP shows "F" when ViewportVisibilityDefault is True, and "."
                        ' otherwise.
                        HtmStr.Append(ImgOpn & IIf(LayVew(RowIdx)("NewVP") = True, VpfTru, VpfFal) & ImgCls)
                    Else
                        HtmStr.Append(CtrOpn & IIf(LayVew(RowIdx)("NewVP") = True, "F", ".") & CelCls)
                    End If
                End If
                If FieldStatus("Description") Then
                    HtmStr.Append(CelOpn & HtmTxt(LayVew(RowIdx)("Description")) & CelCls)
                End If
                HtmStr.Append("</tr>")
            Next
            HtmStr.Append("</table>")
            HtmStr.Append("</div>")
            HtmStr.Append("</body></html>")
            ' The report file is overwritten each time, using the system default encoding. The
            ' Using block closes it before WebWin opens the file.
            Using HtmWrt As New IO.StreamWriter(TmpHtm, False, System.Text.Encoding.Default)
                HtmWrt.Write(HtmStr.ToString())
                HtmWrt.Close()
            End Using
            WebWin.SuspendLayout()
            ' Pumps messages until the browser is done, so that Print, Save, Copy and the exports
            ' act on the page that was just built rather than an older one.
            WebWin.Navigate(TmpHtm)
            While WebWin.IsBusy
                SupGenSystem.DoEvents()
            End While
            WebWin.ResumeLayout()
        End Using
    End Sub

    Private Sub StaLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles StaLst.SelectedIndexChanged
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "Function Currently Unsupported on BricsCAD !!!", True)
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
    End Sub

    ''' <summary>
    ''' Joins up to three keys into a DataView sort expression and skips blank levels. For example,
    ''' Sp1 = "Name" ascending plus Sp3 = "Color" descending gives "Name ASC, Color DESC". A comma
    ''' is added only when text is already present, so a second or third key with no first key does
    ''' not start with a comma.
    ''' </summary>
    Private Sub SrtPrc_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SrtPrc.Click
        Dim SrtTxt As String = ""
        If SupExtStrings.IsValid(Sp1Val.Text) Then
            SrtTxt &= Sp1Val.Text
            SrtTxt &= IIf(Sp1Asc.Checked, " ASC", " DESC")
        End If
        If SupExtStrings.IsValid(Sp2Val.Text) Then
            SrtTxt &= IIf(SupExtStrings.IsValid(SrtTxt), ", ", "")
            SrtTxt &= Sp2Val.Text
            SrtTxt &= IIf(Sp2Asc.Checked, " ASC", " DESC")
        End If
        If SupExtStrings.IsValid(Sp3Val.Text) Then
            SrtTxt &= IIf(SupExtStrings.IsValid(SrtTxt), ", ", "")
            SrtTxt &= Sp3Val.Text
            SrtTxt &= IIf(Sp3Asc.Checked, " ASC", " DESC")
        End If
        ' If all three combos are blank, SrtStr keeps its old value and nothing is rebuilt.
        If SupExtStrings.IsValid(SrtTxt) Then
            SrtStr = SrtTxt
            CollectLayerData()
            ReportGenerate()
        End If
    End Sub

    Private Sub TbrCpy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrCpy.Click
        SupExtWebBrowser.SendToClipboard(WebWin)
    End Sub

    Private Sub TbrExl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrExl.Click
        SupExtWebBrowser.SendToExcel(WebWin)
    End Sub

    Private Sub TbrSav_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrSav.Click
        Using SavDlg As New SaveFileDialog
            SavDlg.Filter = "Hypertext Markup File (*.htm)|*.htm"
            SavDlg.Title = "Create File"
            If SavDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' File.Copy here does not overwrite, so any existing file at the chosen path is
                ' deleted first. The saved file is the last report written to TmpHtm.
                IO.File.Delete(SavDlg.FileName)
                IO.File.Copy(TmpHtm, SavDlg.FileName)
            End If
        End Using
    End Sub

    Private Sub TbrTbl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrTbl.Click
        ' Disables and hides this form while TooStr takes focus, then enables and shows the form
        ' again.
        Me.Enabled = False
        Me.Hide()
        TooStr.Focus()
        Me.Enabled = True
        Me.Show()
    End Sub

    Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrWrd.Click
        SupExtWebBrowser.SendToWord(WebWin)
    End Sub

    ''' <summary>
    ''' All display options share this handler. The data is collected again, not just redrawn,
    ''' because IncXrf and IncVis decide which layers reach LayDat.
    ''' </summary>
    Private Sub TooBar_Event(ByVal sender As Object, ByVal e As EventArgs) Handles HtmFnt.SelectedIndexChanged, HtmSiz.SelectedIndexChanged, HtmPad.SelectedIndexChanged, HtmBrd.CheckedChanged, IncXrf.Click, IncVis.Click, UseTxt.Click
        If Not IsInit Then
            CollectLayerData()
            ReportGenerate()
        End If
    End Sub

End Class
