' Builds a printable HTML report of the active drawing's layers inside a form. A grid picks which
' columns appear and what they are titled, three combos set the sort, and a pull-down lists the
' saved layer states. Load restores options from the registry, fills the grid and combos, and
' lists the layer states. It then calls CollectLayerData and ReportGenerate while IsInit holds
' back the change handlers, and later option changes rerun that same pair. ReportGenerate sorts
' LayDat's default view by SrtStr, writes the HTML to a temp file and shows it in WebWin, which
' print, copy, Excel, Word and save all act on. Closing writes the options back and deletes the
' temp file.
Imports System.IO
Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports IntelliCAD.ApplicationServices
Public Class LayReport
    ''' <summary>
    ''' True only while MainForm_Load runs, so the CellValidated and option-change handlers skip
    ''' regenerating while controls are being filled from the registry.
    ''' </summary>
    Dim IsInit As Boolean = False
    ''' <summary>
    ''' Sort expression in DataView.Sort syntax. It starts as "Name ASC" to match the "Name" default
    ''' put in Sp1Val, and only SrtPrc_Click replaces it.
    ''' </summary>
    Dim SrtStr As String = "Name ASC"
    ''' <summary>
    ''' Registry subkey for this report's own settings, and the topic key passed to ShowHelp; the
    ''' shared HTML options go under "AppGenSet" instead.
    ''' </summary>
    Dim ObjKey As String = "LayTblRep"
    Dim LayDat As New DataTable
    ''' <summary>
    ''' Fixed file name in the user's temp folder. Each ReportGenerate overwrites it, WebWin
    ''' displays it, TbrSav copies it, and closing the form deletes it.
    ''' </summary>
    Dim TmpHtm As String = Path.GetTempPath() & "tempfile.htm"
    ''' <summary>
    ''' The order of this list drives the grid rows, the entries in the three sort combos and the
    ''' header cells. ReportGenerate writes its data cells in this same fixed order, so a new or
    ''' moved field must change both places or headers and cells will no longer line up. A sort
    ''' choice goes straight into DataView.Sort, so each name picked there must also be a column of
    ''' LayDat.
    ''' </summary>
    Dim HdrLst As List(Of String) = New List(Of String) From {
        "Status", "Name", "Off", "Frozen", "Locked", "Color",
        "Linetype", "Lineweight", "Transparency", "PlotStyle",
        "Plot", "NewVP", "Description"}
    ''' <summary>
    ''' Each Fal/Tru pair is base64 PNG data for one flag column, placed after a
    ''' data:image/png;base64 prefix when UseTxt is unchecked: the Fal string when the layer value
    ''' is False, the Tru string when it is True.
    ''' </summary>
    Dim FrzFal As String = "iVBORw0KGgoAAAANSUhEUgAAAA0AAAANCAIAAAD9iXMrAAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAgY0hSTQAAeiYAAICEAAD6AAAAgOgAAHUwAADqYAAAOpgAABdwnLpRPAAAAgNJREFUKFNj/PGn/u/nZ1wCs+4+Kcnf4Lj1sjgDGCQYnEg3OmJhvuL+zTAhllcMv/7WPX7X2LVzgVXHtu5t00/drP74NvXklaKODV3RU6a3ray/czXg4107hv///7dvXxg1e/Wl+7U/Pmd+/5Dy7V3c19eRX14Enb2QMHVD2bo9qUA1DMfu9Vl3br94v+7Hl+zvH9O+vUv49jry64vgL099Pz9yP306PHry1P1Hohgm7p3XtX0mRNH39wnf3kR/fRH65Zn/50cen+47fbxjvXFPwqxNhQwpi9acul3341P6t/dJX9/EfH0V9uVZwOfHnp8eOH+8Y/vhltmRQ74MaacZgPjjh6zvH5K/vo39+iriy/PAz0+8Pz10+XTX7uMti/fXjV5c0IeqO3m9HOj2b68jvj4P+vzU59NDt0/37D/etvxww/j9VZ1De11A6pw7lnRt6gd7MPjzE7/PD90/3XP4eNvqw02T91f13l3SaF2Q2zI7geHomWSNmp3nr2Qgu/3jTdP3V/XfXdY8ud/Wom7R4S16oPADeidiyvyz52M/PQA6y+bDLfMP1wzeXdY6sd8urKc3uqsRFH5fX4UfPhGbMG2yZfPq9hU1R44Gv7pieviAR+vCfIu6xUBFc5f5vzouyPD2SeiDGwFAHUAHJE6bBHIyGAHdtHCZJ1D83G6NJweFAcL8Q7KYJX1JAAAAAElFTkSuQmCC"
    Dim FrzTru As String = "iVBORw0KGgoAAAANSUhEUgAAAA0AAAANCAIAAAD9iXMrAAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAgY0hSTQAAeiYAAICEAAD6AAAAgOgAAHUwAADqYAAAOpgAABdwnLpRPAAAAShJREFUKFNj/P///8fPPybM2s/MzCQpzmesJ2egLX3h6tOzlx49f/np799/BWmO/LwcDEB1T1986Jq25+Dxm0UN6zLKVzgETwSSQDZQBCgOlAWqAakDgs6pu3tn7F2x4cyRU3d//voDJIFsoAhQHKKA4dv3X0dP38uqXHn/4RsgX0S7vKhhLZAEsoEiQHGgLFANw9lLj9sn7zp3+XFt55bXbz9Xt28GqgCSQDZQBCgOlAWqYahq3+wSNvnR03cS+lW9M/cBFR04dhtIAtlAEaA4UBaohgHoWKDXgBITZoMUXbv13Ct6KpCEiwBlgWpA5pl5duMxDygLMo9Y92H6d+q8g1j8S2z4kRAfHz59X7/9YnP/jjnLjp2/8gSoE0gC2UARoDhQFigCADbobrB3kgxtAAAAAElFTkSuQmCC"
    Dim LokFal As String = "iVBORw0KGgoAAAANSUhEUgAAAA4AAAAOCAIAAACQKrqGAAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAgY0hSTQAAeiYAAICEAAD6AAAAgOgAAHUwAADqYAAAOpgAABdwnLpRPAAAAahJREFUKFNj/P///9v3H85cXnrjeg4DGCipFGiqZKnIq0K4CPDw6cO5K3x2Hsz4+/vNx29v//8/9vRp1tyVwrcf3ASaggwYjp2bvnFH4O8fd2YsFJowg6G+R/jLt4D//4JWbMpCV7pyixZQaNIChkMnVwEZl2/cnrnE8ObhkvI2tn3HjrRPS26bbDhrRcndR08ZIErTihjgZrROFn1+cX1BLcPUhUIvX5q/fF2xfkd8yxQRqNLMMiG40v45AY+ObYNoXrhKbvd+/rwKxvoOZqjS/BpViNKlG+c3T5IG+gzobrDA7VevzKasWllazwRSCjRg665miNIpCzV37MtdtUV08/Y4sMCOi1eDgabmVTIinAhR2jtTFEh+/Xni/7/7P74aHTjM8OOrKtBUoHHoSrtnSgGN2bSDAYgOHgWp+/3PDGgqFqUd0yX//z8DVL1nJ8P7DwpAxv9/rkBT60tZ0U3tmiEBMfXEAQawOuv//yP3n2BYsC4cQ+l08f//d126EHDxLMPvn8Z7DjDMX8XQP9f3+p376EqBftq6VwLoMgjqmeW9cfcWiI8BeaGS6tXyvkYAAAAASUVORK5CYII="
    Dim LokTru As String = "iVBORw0KGgoAAAANSUhEUgAAAA4AAAAOCAIAAACQKrqGAAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAgY0hSTQAAeiYAAICEAAD6AAAAgOgAAHUwAADqYAAAOpgAABdwnLpRPAAAAahJREFUKFNj/P//PwMG2HHo4pVbTxiYGH/9+uNsqW2urwxSAlSKBhasPVjdt+rGs6/nH31dd+Z13sSdZ6/cB5mIpg5oXlnXitdf/1tFtev71XQsPrrq+NOU2gVYlNb0rbzz9H1C0+qu2VuA0tqepdvPPrWL7cSiNKt+7tsvv1zTJ0Ns0/atOXnjlWVk25rtJ9AdEJY/Zf/198rulWcu30sonWYV2br92A3D4Mbq3uUoSk9duuua2Ln/GkhpcvWcTfsuTFm2N6Zs9s3Hr9Rd81GUds/e4prUvf7EE/+cKacu3QM64OG7P0evPO1btV3SKgNFaXbjwlXbT0aVzirvW/fv3/8Dl19Wz9id1bXxyLlFIqbpKEoNA2qAJt18+GbzoauxDaui6lYWTNo7fce1y7eXoCvV96m4+vL3zE0XPLKnh1UuqVt4umPdtUX7zzVOm5xa3Y9iqp53xaWn3+duuZDYubls9pFpW0+sPno8p3OpUWjLoTO30ZXuOPN4zpbzBVN3bD2+qX72RqCi4Nwpq7efxBIFBv41QGe5pPSahdfGls5cte0EPOYB9cim1YmL2C0AAAAASUVORK5CYII="
    Dim OffFal As String = "iVBORw0KGgoAAAANSUhEUgAAAAkAAAAOCAIAAABy9qH/AAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAgY0hSTQAAeiYAAICEAAD6AAAAgOgAAHUwAADqYAAAOpgAABdwnLpRPAAAAUlJREFUKFNj/P//PwMDw/vXJz++ufD18wNOHjleQR1RSVugIANQ7t2LAyd3GN844fToSviNU967VqqfPtT+//9fhi8fLp/bpf35Vcu/P6f+/3/07+/VL+/mHtxoff74BIYrx1Ne3sv7//8+0AAY+PzhxdSVs3QYzu21/vFxFtAEJLn/v38e373WjuHs/sh3Txr///+AJPf3y4c1a+bqMTx/uPX8fuc/P4/B5f79e3ztTO7uDdlAd/47f6Tk+b3W///fg6V/f363busK/x/f34P88P7N1VN7fP/+PgeWe3bjfOnpwxNB/gbiP7+/zl4z5fDpuYdOzT10clbn9M5nj05D5YBU17QJQPLgvvub1i6PzKmB2A3SBwReSV1Vzavbe3ZX1LSa+FWhyNX0rn769O2mjUcmTu6PzOtHkQNy2icu1LcJCkmuhnsGAN9dKkoMs6R2AAAAAElFTkSuQmCC"
    Dim OffTru As String = "iVBORw0KGgoAAAANSUhEUgAAAAkAAAAOCAIAAABy9qH/AAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAgY0hSTQAAeiYAAICEAAD6AAAAgOgAAHUwAADqYAAAOpgAABdwnLpRPAAAAW9JREFUKFNj/P//PwMDw+SV+5+8+vDp8w8xIR5tJckwNxOgIANQrn7O9onrTi46eHPB4VsTtp7N6V/TMG0DSM/U1ft7Vx8/9vDrsYdf1px9MnvfpSm7L2f2rpq74TBD8cT1h26/B6oCgg3nn0/afmn6nvNTd1/2L5rKEF+/5OTjb0CJey8/rj/3rGvjhRl7Liw8fMsivp0ho2vF2vOPtl55vvHik0XH7rWtP9O/9fTMfVe98iczrN53tnL+rpVn7y06fnPirgtNa4/1bj1TPHtHXO1chj9//9XP3TZx19mp+y60bTpet/Jw99bTzll9z99+BPlhw8Hz6ZPWdm0/UbpkX8em46FNC/O6loP8AMTvP38LrJrduPFQwcJdnZuP22X27D97EyoHpALypwLJg/vub1q73NCnAuIlkD4g8Erqqmpe3d6zu6Km1cSvCkWupnf106dvN208MnFyf2ReP4ockNM+caG+TVBIcjVEAggAhO4NVe9BiOsAAAAASUVORK5CYII="
    Dim PltFal As String = "iVBORw0KGgoAAAANSUhEUgAAAA0AAAAOCAIAAAB7HQGFAAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAgY0hSTQAAeiYAAICEAAD6AAAAgOgAAHUwAADqYAAAOpgAABdwnLpRPAAAAiRJREFUKFNj/P//PwMYnDt//fjJy0+fvRQW4isuiAeLPWNg+MnAAFTAygBUd/bctSnTVy5asvn2nUf///9ds27bjl3b/v8Hsq//83f4z8j4vzGXoaS8D6YCqOVv39Et//+/nzKj5///a7/DXH8zM/5ryvz//zbDk6evcgs6gUoWHvzUt/Xlgqubjj3cf/vuzmfett9Ymf/Upv7/f+P//2cgeydMWdnZM+/cg0+NKx78/Hmv7WDPx0TfD2wsPyoTgVb////k//9PIHVAkFPY8uPHq8WHr+2/eu5usvtLTtbTfnYLl02aPmfK//8fQX4FK/u1bOXa81eOPn17+XlO6EMe9ruJfhu2zD56ctexcxfL6yZA1P1MTitcunbVyrXTLyT63OTnOORpuWLD7GXrV7Z0TQXKbt91NDm9gQGo6OT543//Xt0b6XpJiPN0qOvB4+uevrx68/6dl2/f3nrwfNPWI/HJtQylFcXb9288UxBzSpT7gI/N+49nP3+9s/PggarGiQEh+QWVk/yC8pev3M7Q2lG6Lyf6oATPuVjP95/OTl0wKyWjMDy6YPrC43uP3L1642FyehPIfUsinHdJ8+0LdHr+6sS8VctSs+v2Hr4IDHBIOHz68gtoXlXtZIatMvyrHfTbu0orqotTs0vDo/PDIos3bz974dKDCZOXABV19q87feEJ0L93//+/9///0///PwADCGIMUBqI2npX79x/DSICAJlQaabEKWoFAAAAAElFTkSuQmCC"
    Dim PltTru As String = "iVBORw0KGgoAAAANSUhEUgAAAA0AAAAOCAIAAAB7HQGFAAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAgY0hSTQAAeiYAAICEAAD6AAAAgOgAAHUwAADqYAAAOpgAABdwnLpRPAAAAaJJREFUKFNdkfsvgmEUx/MP2Pxfxsb4wS82GbOxmrQ30VayFi26uGWE2BSWouRtWmVNKtJSSTfpMrnTawvLcl5PC52dnec55/s5Z8+lplQqUX7Me3bhdJ1ns7d1dbXM/nZU/DXgTr2hqVmNam03GktBqt7AtToLbP4aZQCbqBAgCA9NEJmsiWouk73ro49BddlGCPXP8jPcGPa7TwLbeuu/eZBIpjRCkdKTeKctPBYKH/UqKUTWsKyag7yzZxQ0mAdTd9JuVzrR1StiDinYXAWiKWiZVxrszvBl5vPl9S10kdw/8IikaoPZY3PG6Ji0zDU00UQzezzByvqmhYZNt3XwueNq8ZxxYGgOiD38iNrNpQBktkeLxS+oYrwl2aJ5dcsRTz0Fore5ByKSzO0YHe1UDsnNLB/j1ghCb+6Il3xBt+9isGUg0QfJuK4xlTlAXd5U7p7A+CoQULPFEQ+Gr6ndI+T5UAk8dvXAk+gbWzlmW7DyIvm3TwDYHDl5XzSA9BYGxOZWxq7p1OdPSuRrkI5Naj2+TPldqn4JtQnEm7g1hKRvUDaEVRiCFjYAAAAASUVORK5CYII="
    ''' <summary>
    ''' Icon pair for the Status column, which ReportGenerate reads from the "Status" field of each
    ''' row.
    ''' </summary>
    Dim StaFal As String = "iVBORw0KGgoAAAANSUhEUgAAABAAAAAJCAIAAAC0SDtlAAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAgY0hSTQAAeiYAAICEAAD6AAAAgOgAAHUwAADqYAAAOpgAABdwnLpRPAAAAJlJREFUKFNtkDEOwyAMRcP9r9QRMnIGChIoqEMUAQMg0V9ctSTkjfZ/Noa11pYJFBljc/1TQe9CrTWlFGPMOc/dk0DR4zheHWstnBDCqP2FUgpFnXOIjoza8uhIKTGGps4opYwxz853w7qupGEJuDhIb9umtRZCnG4YNe89NDwPayEgiomc85tf+mn7vo9ROv1GoAZpNHX8pTfVpWggmB2sCwAAAABJRU5ErkJggg=="
    Dim StaTru As String = "iVBORw0KGgoAAAANSUhEUgAAABAAAAAJCAIAAAC0SDtlAAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAgY0hSTQAAeiYAAICEAAD6AAAAgOgAAHUwAADqYAAAOpgAABdwnLpRPAAAAOtJREFUKFNj/P//PwMS+PrzD5D3+v13BQleZHEEG6gBAr78+A1Ebz5+v/nk/YkbL45de3H5wQe4LJzBAFf64fOP648/HL/xZu+FJ+uP3QWiBbuvXbj/6fC1p8jaQBo+ff0FRJcefoQoXbjnOlApMkLWxuCfUgdEpe3zgHogpmKinvVXZ265NHHT1QkbL4FsAIK0yi6Itt0XngIRXM/CHdfn77o6fdvlFfvvzF9/JK58GlQDprblh+/N2X1r4Z5b647cWbgJqHSqb0p9cmknigY0bTvPPAIpLZvql9IAVAqRxaIBWRvQnXClEHEAc788kXTLUc4AAAAASUVORK5CYII="
    Dim VpfFal As String = "iVBORw0KGgoAAAANSUhEUgAAAA4AAAAOCAIAAACQKrqGAAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAgY0hSTQAAeiYAAICEAAD6AAAAgOgAAHUwAADqYAAAOpgAABdwnLpRPAAAAAlwSFlzAAAOwwAADsMBx2+oZAAAAalJREFUKFNj/P///4dXCVc/T332tNdX7/7mS4pActNFeWmZUn3WYB65HQwwwPj+ZTyQfe6xxPEn+f+/b7eRO37kkSUjp6e1aJ2JzGOgFFw145E7X35+aFbieXzng4S80EdBrl/vvrI8esenIvj6/htONomJ1srcEHOZPYLZL77K4mK5ZKL4VpDzOyvDD16WL6Kcb6+9lv7M6PH++TwdFQ+IUiagy4D2ygt9Ymf68f/fr///fv//+4uN8Ss/0+srD9+6SW5HuHXVwUZRlsc68j+4mL//+/eL4e+v/39//v/z6ycj39WXMi8/89TOl0aYCvTHu6+s//7+BKn7A1IHVP3uBz9QHGjqrRUlQARyADBcgP4F+uPnr39gRSD049e/Rx+EgeI7n7nBHcACDD9R1gJFwW/nX6jICbzl+3v/I4Pyo0/CqiIfWP6Ws0lPhytlAoazqcxjYLicfFWx6qLTjU9aq6+4nXpTc/8ls5H4dZ0/DgilkBAGhp8KR1e2yQKgP4CkMns7xDx+9dNwpQzAiEUGquHdaCIQLlCcCaGJEIsRqANZjVpEDy4tAGaj8cPb8DJ6AAAAAElFTkSuQmCC"
    Dim VpfTru As String = "iVBORw0KGgoAAAANSUhEUgAAAA0AAAANCAIAAAD9iXMrAAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAgY0hSTQAAeiYAAICEAAD6AAAAgOgAAHUwAADqYAAAOpgAABdwnLpRPAAAAAlwSFlzAAAOwwAADsMBx2+oZAAAAW5JREFUKFNj/P///4t3X7Ydu8HKwvzj159UP9PZm05zsLH8/vPXy0pDQoiHAQyYINT528/YWJhOXXs8b+tZIAlkA0UgUgh1QE3vPn1TlhHWVBA9fe0RkASygSJww4BKGYH2Tlh19Mz1J+JCPL253m8/fhPm5yqevPXluy8mmjIFYdYQ8xgLJmzeevxGQZiNvaHilDXHYj2MFu84lxNidfD8/QmrjiAsnr3p1Jaj14Gmrtx7CUiqhncDyVVgNlAcKLvv7F2gILOyud/ktcfYWVkcjJQmrDzib6e14eBVHxtNoLb6ubsFeDjV5UWBGkDu61l++MyNJ1ryYnVJzuduPTNSk2qat/faw1cmGjIlkbZAq9UiekDhAuH42WpVTN/RPH8vkASy4eKIcLn56I2sKP+xKw/WHbwS52F079k7IBsoAhSH+4MFwrLWV4AwAu21QaHAxCglwo8czgxA98EBxLOYACgO8gdcH9C9KGYgcQDFx8zxuWdJEgAAAABJRU5ErkJggg=="
    Public Sub New()
        ' 此為設計工具所需的呼叫。
        InitializeComponent()
        ' 在 InitializeComponent() 呼叫之後加入任何初始設定。
    End Sub
    ''' <summary>
    ''' Called once from MainForm_Load and never clears StaLst, so calling it again would list each
    ''' state twice.
    ''' </summary>
    Private Sub CollectLayerStates()
        ' -------------------------------------------------
        ' Add Layer State names to the pull-down list
        ' -------------------------------------------------
        Dim thisDb As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using trans As Transaction = thisDb.TransactionManager.StartTransaction()
            ' Passing True to LayerStatesDictionaryId asks for the layer-state dictionary to be
            ' created if the drawing has none, so the loop below simply adds nothing when there
            ' are no states.
            Using lsm As LayerStateManager = thisDb.LayerStateManager

                ' Get the Layer State dictionary object
                Using dict As DBDictionary =
                    DirectCast(trans.GetObject(thisDb.LayerStateManager.LayerStatesDictionaryId(True),
                                               OpenMode.ForRead), DBDictionary)
                    ' Each dictionary key is a layer state name, and it is added to the pull-down
                    ' as it stands.
                    For Each Lyr As Collections.DictionaryEntry In dict
                        StaLst.Items.Add(Lyr.Key)
                    Next
                End Using
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Finds the grid row whose first cell reads the field name plus a colon, e.g. "Frozen:", and
    ''' returns its check box from column 1. It returns False when no row matches, so an unknown
    ''' name simply drops that column from the report.
    ''' </summary>
    Private Function FieldStatus(ByVal FldNam As String) As Boolean
        FieldStatus = False
        For Row As Int16 = 0 To FldGrd.RowCount - 1
            If FldGrd.Item(0, Row).Value = FldNam & ":" Then
                FieldStatus = FldGrd.Item(1, Row).Value
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Same row lookup as FieldStatus, but returns the user's title from column 2, or an empty
    ''' string when no row matches.
    ''' </summary>
    Private Function FieldTitle(ByVal FldNam As String) As String
        FieldTitle = ""
        For Row As Int16 = 0 To FldGrd.RowCount - 1
            If FldGrd.Item(0, Row).Value = FldNam & ":" Then
                FieldTitle = FldGrd.Item(2, Row).Value
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Moving the current cell to column 0 of the same row makes the grid end the edit of the
    ''' clicked cell, so a check box change is validated at once and CellValidated regenerates the
    ''' report.
    ''' </summary>
    Private Sub FldGrd_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) _
            Handles FldGrd.CellContentClick
        ' Commit the row just left
        FldGrd.CurrentCell = FldGrd(0, FldGrd.CurrentCell.RowIndex)
    End Sub
    Private Sub FldGrd_CellValidated(sender As Object, e As DataGridViewCellEventArgs) _
            Handles FldGrd.CellValidated
        ' Skipped while MainForm_Load adds the grid rows, because each added row can raise
        ' validation before the form is ready.
        If IsInit = False Then
            CollectLayerData()
            ReportGenerate()
        End If
    End Sub
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) _
            Handles MyBase.FormClosing
        ' The HTML look options go under the shared "AppGenSet" key; the field choices below go
        ' under ObjKey, using the same names MainForm_Load reads back.
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmBrd", HtmBrd.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmFnt", HtmFnt.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmPad", HtmPad.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmSiz", HtmSiz.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "IncVis", IncVis.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "IncXrf", IncXrf.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "UseTxt", UseTxt.Checked)
        ' Each field stores two values, e.g. "FrozenVal" for the check box and "FrozenTxt" for the
        ' column title, both read through the grid lookups.
        For Each HdrNam As String In HdrLst
            SupExtRegistry.RegPutValue("ToolPac", ObjKey, HdrNam & "Val", FieldStatus(HdrNam))
            SupExtRegistry.RegPutValue("ToolPac", ObjKey, HdrNam & "Txt", FieldTitle(HdrNam))
        Next
        ' Remove the temp file
        File.Delete(TmpHtm)
    End Sub
    ''' <summary>
    ''' Order matters here: the grid rows must exist before ReportGenerate, since FieldStatus and
    ''' FieldTitle read them, and IsInit must stay True until the first report is built.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Notes the start of Loading to avoid processing during SelectedIndexChanged events
        IsInit = True
        ' Populate form from registry and arrays
        For Each HtmFlt In FontFamily.Families
            HtmFnt.Items.Add(HtmFlt.Name)
        Next
        HtmBrd.Checked = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "HtmBrd", False)
        HtmFnt.Text = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "HtmFnt", "Arial")
        HtmPad.Text = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "HtmPad", "2")
        HtmSiz.Text = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "HtmSiz", "2 (10 pt)")
        IncVis.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "IncVis", False)
        IncXrf.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "IncXrf", False)
        UseTxt.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "UseTxt", False)
        For Each HdrNam As String In HdrLst
            ' Defaults are every field shown and titled with its own name, so the first run lists
            ' all thirteen columns.
            Dim HdrVal As Boolean = SupExtRegistry.RegGetValue("ToolPac", ObjKey, HdrNam & "Val", True)
            Dim HdrTxt As String = SupExtRegistry.RegGetValue("ToolPac", ObjKey, HdrNam & "Txt", HdrNam)
            FldGrd.Rows.Add(New Object() {HdrNam & ":", HdrVal, HdrTxt})
        Next
        ' Populate sort combos
        Sp1Val.Items.Add("")
        Sp2Val.Items.Add("")
        Sp3Val.Items.Add("")
        Sp1Val.Items.AddRange(HdrLst.ToArray)
        Sp2Val.Items.AddRange(HdrLst.ToArray)
        Sp3Val.Items.AddRange(HdrLst.ToArray)
        ' Matches the initial SrtStr of "Name ASC", so the combo agrees with the first report's
        ' order.
        Sp1Val.Text = "Name"
        ' Collects initial data, creates report and notes end of initialization 
        CollectLayerStates()
        CollectLayerData()
        ReportGenerate()
        IsInit = False
    End Sub
    Private Sub Print_Click(sender As Object, e As EventArgs) Handles Print.Click
        WebWin.ShowPrintDialog()
    End Sub
    Private Sub ReportGenerate()
        ' Sorting the default view orders the rows below without touching the order of rows in
        ' LayDat.
        Using View As DataView = LayDat.DefaultView
            View.Sort = SrtStr
            ' The HTML font size is the first character of the size text, e.g. "2 (10 pt)" gives
            ' size='2', so each size entry must begin with its one-digit value.
            Dim TmpFnt As String = "<font face='" & HtmFnt.Text & "' size='" &
                HtmSiz.Text.Substring(0, 1) & "'>"
            Dim FntCmp As String = "</font>"
            Dim TmpHdr As String = "<th>" & TmpFnt & "&nbsp;"
            Dim TmpFtr As String = "&nbsp;" & FntCmp & "</th>"
            ' Prefix and suffix for an image cell; the icon's base64 string goes between them to
            ' form an inline data URI.
            Dim TmpImP As String = "<td align='center'>&nbsp;<img border='0' src='" &
                "data:image/png;base64,"
            Dim TmpImS As String = "'>&nbsp;</td>"
            Dim TmpStP As String = "<td align='center'>" & TmpFnt & "&nbsp;"
            Dim TmpTdP As String = "<td>" & TmpFnt & "&nbsp;"
            Dim TmpSuf As String = "&nbsp;" & FntCmp & "</td>"
            Dim HtmStr As New System.Text.StringBuilder(100000)
            HtmStr.Append("<html><body>")
            HtmStr.Append("<div align='center'>")
            HtmStr.Append(TmpFnt & "<b>Layer Report</b>" & FntCmp & "<br>")
            ' The selected layer state name is shown as a subtitle only when one has been picked,
            ' which tells the reader which restored state the table shows.
            If SupExtStrings.IsValid(StaLst.Text) Then
                HtmStr.Append(TmpFnt & "<b>" & StaLst.Text & "</b>" & FntCmp & "<br>")
            End If
            ' Third heading line: the value SupExtEditor.FullName returns for the active editor.
            HtmStr.Append(TmpFnt & "<b>" &
                          SupExtEditor.FullName(SupExtEditor.ActEdt) & "</b>" & FntCmp & "<br>")
            ' Date and time use the current culture's long formats, taken at the moment the report
            ' is built.
            HtmStr.Append(TmpFnt &
                          Format(Now(), "Long Date") & "  " &
                          Format(Now(), "Long Time") &
                          FntCmp & "<br>")
            HtmStr.Append("<p>")
            ' CInt(True) is -1 in VB, so Math.Abs turns a checked HtmBrd into border='1' and an
            ' unchecked one into border='0'. The pad text goes into cellpadding unchanged.
            HtmStr.Append("<table style='border-collapse: collapse' border='" &
                          Math.Abs(CInt(HtmBrd.Checked)) & "' bordercolor='#000000' cellpadding='" &
                          HtmPad.Text & "'>")
            HtmStr.Append("<tr>")
            ' Header cells follow HdrLst order and skip unchecked fields, using the user's titles.
            For Each HdrNam As String In HdrLst
                If FieldStatus(HdrNam) Then
                    HtmStr.Append(TmpHdr & FieldTitle(HdrNam) & TmpFtr)
                End If
            Next
            HtmStr.Append("</tr>")
            ' Rows come out in the sorted view's order. Each cell block below is tested with the
            ' same FieldStatus check as its header so the columns stay aligned.
            For Row As Integer = 0 To View.Count - 1
                HtmStr.Append("<tr>")
                If FieldStatus("Status") Then
                    ' In text mode a status shows "." when Status is True and "U" when it is
                    ' False; the other flags use their own letters below.
                    If UseTxt.Checked = False Then
                        HtmStr.Append(TmpImP & _
                                      IIf(View(Row)("Status") = True, StaTru, StaFal) &
                                      TmpImS)
                    Else
                        HtmStr.Append(TmpStP &
                                      IIf(View(Row)("Status") = True, ".", "U") &
                                      TmpSuf)
                    End If
                End If
                If FieldStatus("Name") Then
                    ' Name and Description are HTML-encoded, so characters such as < or & in layer
                    ' names or descriptions display as text; the other columns are appended as
                    ' stored.
                    HtmStr.Append(TmpTdP & System.Net.WebUtility.HtmlEncode(View(Row)("Name").ToString()) & TmpSuf)
                End If
                If FieldStatus("Off") Then
                    If UseTxt.Checked = False Then
                        HtmStr.Append(TmpImP & IIf(View(Row)("Off") = True, OffTru, OffFal) & TmpImS)
                    Else
                        ' Text mode marks an off layer with "O" and leaves "." otherwise.
                        HtmStr.Append(TmpStP & IIf(View(Row)("Off") = True, "O", ".") & TmpSuf)
                    End If
                End If
                If FieldStatus("Frozen") Then
                    If UseTxt.Checked = False Then
                        HtmStr.Append(TmpImP & IIf(View(Row)("Frozen") = True, FrzTru, FrzFal) & TmpImS)
                    Else
                        ' Text mode marks a frozen layer with "F".
                        HtmStr.Append(TmpStP & IIf(View(Row)("Frozen") = True, "F", ".") & TmpSuf)
                    End If
                End If
                If FieldStatus("Locked") Then
                    If UseTxt.Checked = False Then
                        HtmStr.Append(TmpImP & IIf(View(Row)("Locked") = True, LokTru, LokFal) & TmpImS)
                    Else
                        ' Text mode marks a locked layer with "L".
                        HtmStr.Append(TmpStP & IIf(View(Row)("Locked") = True, "L", ".") & TmpSuf)
                    End If
                End If
                If FieldStatus("Color") Then
                    If UseTxt.Checked = False Then
                        ' In image mode the Color cell shows a Wingdings "n" glyph tinted with the
                        ' row's ColorOLE value, formatted by SupExtColorSys.Rgb2Str as an RGB()
                        ' color, followed by ColorName; text mode shows only ColorName.
                        HtmStr.Append("<td>&nbsp;<font face='Wingdings' color=" & "RGB(" &
                                       SupExtColorSys.Rgb2Str(View(Row)("ColorOLE")) & ")>" & "n" & "</font>")
                        HtmStr.Append(TmpFnt & "&nbsp;" & View(Row)("ColorName") & "&nbsp;" & FntCmp & "</td>")
                    Else
                        HtmStr.Append(TmpTdP & View(Row)("ColorName") & TmpSuf)
                    End If
                End If
                If FieldStatus("Linetype") Then
                    HtmStr.Append(TmpTdP & View(Row)("Linetype") & TmpSuf)
                End If
                If FieldStatus("Lineweight") Then
                    ' Lineweight is turned to Single and formatted by
                    ' SupGenWeights.WeightToString, not shown as the raw stored number.
                    HtmStr.Append(TmpTdP & SupGenWeights.WeightToString(CSng(View(Row)("Lineweight")), -1, True) & TmpSuf)
                End If
                If FieldStatus("Transparency") Then
                    HtmStr.Append(TmpTdP & View(Row)("Transparency") & TmpSuf)
                End If
                If FieldStatus("PlotStyle") Then
                    HtmStr.Append(TmpTdP & View(Row)("PlotStyle") & TmpSuf)
                End If
                If FieldStatus("Plot") Then
                    If UseTxt.Checked = False Then
                        HtmStr.Append(TmpImP & IIf(View(Row)("Plot") = True, PltTru, PltFal) & TmpImS)
                    Else
                        ' Plot is reversed from the other flags: "." when the layer plots and "N"
                        ' when it does not.
                        HtmStr.Append(TmpStP & IIf(View(Row)("Plot") = True, ".", "N") & TmpSuf)
                    End If
                End If
                If FieldStatus("NewVP") Then
                    If UseTxt.Checked = False Then
                        HtmStr.Append(TmpImP & IIf(View(Row)("NewVP") = True, VpfTru, VpfFal) & TmpImS)
                    Else
                        ' Text mode marks a layer frozen in new viewports with "F", the same
                        ' letter as Frozen; the column title tells them apart.
                        HtmStr.Append(TmpStP & IIf(View(Row)("NewVP") = True, "F", ".") & TmpSuf)
                    End If
                End If
                If FieldStatus("Description") Then
                    HtmStr.Append(TmpTdP & System.Net.WebUtility.HtmlEncode(View(Row)("Description").ToString()) & TmpSuf)
                End If
                HtmStr.Append("</tr>")
            Next
            HtmStr.Append("</table>")
            HtmStr.Append("</div>")
            HtmStr.Append("</body></html>")
            ' Create a StreamWriter to the temp file
            Using Writ As New StreamWriter(TmpHtm, False, System.Text.Encoding.Default)
                ' The StreamWriter is opened with append set to False, so each run replaces the
                ' temp file, written in the system's default ANSI encoding.
                Writ.Write(HtmStr.ToString)
                Writ.Close()
            End Using
            WebWin.SuspendLayout()
            ' Navigate loads the file asynchronously; the loop pumps messages until WebWin stops
            ' loading, so printing, copying or saving right after this method works on the new
            ' page.
            WebWin.Navigate(TmpHtm)
            While WebWin.IsBusy
                SupGenSystem.DoEvents()
            End While
            WebWin.ResumeLayout()
        End Using
    End Sub
    ''' <summary>
    ''' Temporarily applies the chosen layer state so the report reflects it, then puts the
    ''' drawing's layers back as they were.
    ''' </summary>
    Private Sub StaLst_SelectedIndexChanged(sender As Object, e As EventArgs) _
            Handles StaLst.SelectedIndexChanged
        Dim LayStaNam As String = StaLst.Text
        ' Name for a temporary layer state that holds the current layer settings while the chosen
        ' state is shown.
        Dim TmpNam As String = SupExtDateTime.DateTimeKey(Nothing)
        Using LayStaMgr As LayerStateManager =
            Core.Application.DocumentManager.MdiActiveDocument.Database.LayerStateManager
            ' The current layer settings are saved first, so the Finally block can restore them
            ' whether the report succeeds or fails.
            Try
                ' Save the existing layer state
                LayStaMgr.SaveLayerState(TmpNam,
                    LayerStateMasks.On Or LayerStateMasks.Frozen Or LayerStateMasks.Locked Or
                    LayerStateMasks.Plot Or LayerStateMasks.NewViewport Or LayerStateMasks.Color Or
                    LayerStateMasks.LineType Or LayerStateMasks.LineWeight Or LayerStateMasks.PlotStyle Or
                    LayerStateMasks.CurrentViewport, ObjectId.Null)
                ' Restore the test state
                LayStaMgr.RestoreLayerState(StaLst.Text, ObjectId.Null, 0,
                    LayerStateMasks.On Or LayerStateMasks.Frozen Or LayerStateMasks.Locked Or
                    LayerStateMasks.Plot Or LayerStateMasks.NewViewport Or LayerStateMasks.Color Or
                    LayerStateMasks.LineType Or LayerStateMasks.LineWeight Or LayerStateMasks.PlotStyle)
                ' The data is collected and the report built while the chosen state is still
                ' applied, so both reflect that state rather than the drawing's own.
                CollectLayerData()
                ReportGenerate()
            Catch ex As Exception
                ' Only a message is shown; the Finally block still restores the saved settings.
                MsgBox("Error Restoring State")
            Finally
                ' Restores the layers to how they were before the selection, then deletes the
                ' temporary state so it does not stay in the drawing.
                LayStaMgr.RestoreLayerState(TmpNam, ObjectId.Null, 0,
                    LayerStateMasks.On Or LayerStateMasks.Frozen Or LayerStateMasks.Locked Or
                    LayerStateMasks.Plot Or LayerStateMasks.NewViewport Or LayerStateMasks.Color Or
                    LayerStateMasks.LineType Or LayerStateMasks.LineWeight Or LayerStateMasks.PlotStyle)
                LayStaMgr.DeleteLayerState(TmpNam)
            End Try
        End Using
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
    ''' <summary>
    ''' Joins the non-empty sort levels into one DataView sort string. For example, "Name"
    ''' ascending, an empty second level and "Color" descending give "Name ASC, Color DESC". If all
    ''' three levels are empty, SrtStr and the report are left unchanged.
    ''' </summary>
    Private Sub SrtPrc_Click(sender As Object, e As EventArgs) Handles SrtPrc.Click
        Dim NewSrt As String = ""
        If SupExtStrings.IsValid(Sp1Val.Text) Then
            NewSrt = NewSrt & Sp1Val.Text
            NewSrt = NewSrt & IIf(Sp1Asc.Checked, " ASC", " DESC")
        End If
        If SupExtStrings.IsValid(Sp2Val.Text) Then
            ' A comma is added only when an earlier level already added text, so skipping level 1
            ' does not leave a leading comma.
            NewSrt = NewSrt & IIf(SupExtStrings.IsValid(NewSrt), ", ", "")
            NewSrt = NewSrt & Sp2Val.Text
            NewSrt = NewSrt & IIf(Sp2Asc.Checked, " ASC", " DESC")
        End If
        If SupExtStrings.IsValid(Sp3Val.Text) Then
            NewSrt = NewSrt & IIf(SupExtStrings.IsValid(NewSrt), ", ", "")
            NewSrt = NewSrt & Sp3Val.Text
            NewSrt = NewSrt & IIf(Sp3Asc.Checked, " ASC", " DESC")
        End If
        If SupExtStrings.IsValid(NewSrt) Then
            SrtStr = NewSrt
            CollectLayerData()
            ReportGenerate()
        End If
    End Sub
    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
        SupExtWebBrowser.SendToClipboard(WebWin)
    End Sub
    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        SupExtWebBrowser.SendToExcel(WebWin)
    End Sub
    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
        ' Save to new file
        Using saveFileDialog As New SaveFileDialog
            saveFileDialog.Filter = "Hypertext Markup File (*.htm)|*.htm"
            saveFileDialog.Title = "Create File"
            ' File.Copy without overwrite fails when the target exists, so any existing file is
            ' deleted first; the copy is whatever ReportGenerate last wrote.
            If (saveFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                File.Delete(saveFileDialog.FileName)
                File.Copy(TmpHtm, saveFileDialog.FileName)
            End If
        End Using
    End Sub
    Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click
        ' Temporarily unload dialog
        Me.Enabled = False
        Me.Hide()
        TooStr.Focus()
        Me.Enabled = True
        ' Restore the dialog box
        Me.Show()
    End Sub
    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        SupExtWebBrowser.SendToWord(WebWin)
    End Sub
    ''' <summary>
    ''' Every display option shares this handler: after initialization, any change of border, font,
    ''' padding, size, text mode or the two include options re-collects the data and rebuilds the
    ''' report.
    ''' </summary>
    Private Sub TooBar_Event(sender As Object, e As EventArgs) Handles HtmBrd.CheckedChanged, _
        HtmFnt.SelectedIndexChanged, HtmPad.SelectedIndexChanged, HtmSiz.SelectedIndexChanged, _
        IncXrf.Click, IncVis.Click, UseTxt.Click
        If IsInit = False Then
            CollectLayerData()
            ReportGenerate()
        End If
    End Sub
End Class
