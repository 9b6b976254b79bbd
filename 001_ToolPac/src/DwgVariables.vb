''' <summary>
''' Keeps a catalogue of named variables, each tagged with a version range, a read-only flag and a
''' scope, and turns it into lookup dictionaries for the running version. AllVarDetails builds the
''' catalogue as comma-separated strings. GetValDictionary parses each string into a
''' VariableProperties value, keeps those whose range covers the number VersionNum returns for
''' ActEdt, and filters them by scope. GetDbsVarNames and GetSysVarNames are the public entry
''' points, for drawing-stored and application-held variables. Nothing is cached between calls, so
''' every call rebuilds both the catalogue and the dictionary.
''' </summary>
Public Module DwgVariables
    ''' <summary>
    ''' Builds a new list on every call, one string per variable in the form
    ''' "MinVer,MaxVer,ReadOnly,Scope,Name". ReadOnly is Y or N. Scope is E for a variable held by
    ''' the application only, D for one stored in the drawing only, and B for both. GetValDictionary
    ''' splits each line on commas and takes the name from the fifth field, so a name must not
    ''' contain a comma. Order in the list does not change the result, except that Remove below
    ''' takes out only the first matching string.
    ''' </summary>
    Public Function AllVarDetails() As List(Of String)
        ' Res is a local list created on each call, so a caller that adds to or removes from the
        ' returned list does not change what the next call returns. GetValDictionary depends on
        ' that when it calls this function afresh.
        Dim Res As New List(Of String)

        ' Scope E keeps _PKSER and _VERNUM out of GetDbsVarNames; they appear only in
        ' GetSysVarNames.
        Res.Add("17.00,19.10,Y,E,_PKSER") 'Undocumented. I don't want it in database
        ' Traced through GetValDictionary, this line gives MinVer 17.0, MaxVer 19.1, RedOnl True
        ' (flag Y), DbsRes False (scope is E) and EdtRes True (scope is not D). On 18.1 it
        ' therefore lands in the application dictionary as a read-only entry and is skipped for
        ' the drawing one.
        Res.Add("17.00,19.10,Y,E,_VERNUM") 'Undocumented. I don't want it in database

        ' This entry is added only so that the matching Remove near the end can take it out again.
        ' If this Add line were deleted on its own, that Remove would find nothing and return
        ' False without raising an error, so the result would be unchanged.
        Res.Add("17.10,19.10,N,E,3DCONVERSIONMODE")
        ' No field is trimmed after Split. A space after a comma stays in the field: " N" is not
        ' "Y", so the entry is writable; " E" is neither "E" nor "D", so it counts for both
        ' scopes; and " NAME" becomes a key with a leading space.
        Res.Add("17.00,19.10,N,E,3DDWFPREC")

        ' The Remove for 3DOSMODE repeats all five fields. If MinVer here were changed to 18.20
        ' and the Remove string were left as it is, the strings would no longer be equal, and
        ' 3DOSMODE would appear on 18.2 and later.
        Res.Add("18.10,19.10,N,E,3DOSMODE")
        Res.Add("17.10,19.10,N,E,3DSELECTIONMODE")

        Res.Add("17.00,19.10,N,E,ACADLSPASDOC") 'Undocumented. I am not going to use it
        Res.Add("17.00,19.10,Y,E,ACADPREFIX")
        Res.Add("17.00,19.10,Y,E,ACADVER")
        Res.Add("17.00,18.20,N,E,ACISOUTVER")
        ' ADCSTATE and DBCSTATE are the two entries with MinVer 15.05. On a running version from
        ' 15.05 up to just below 17.0, they are therefore the only names returned, and both go
        ' only to GetSysVarNames because their scope is E. GetDbsVarNames is empty for those
        ' versions.
        Res.Add("15.05,19.10,Y,E,ADCSTATE")
        Res.Add("17.00,19.10,N,E,AFLAGS")
        ' Scope D gives DbsRes True and EdtRes False. On any version from 17.0 to 19.1,
        ' ALLOWEXTENDEDNAMES is a key in GetDbsVarNames and is absent from GetSysVarNames.
        Res.Add("17.00,19.10,N,D,ALLOWEXTENDEDNAMES")
        ' Scope B sets both DbsRes and EdtRes. ANGBASE is therefore added, as its own copy of the
        ' structure, to the dictionary built for "D" and to the one built for "E".
        Res.Add("17.00,19.10,N,B,ANGBASE")
        Res.Add("17.00,19.10,N,B,ANGDIR")

        Res.Add("17.10,19.10,N,B,ANNOALLVISIBLE")
        ' Worked case for MinVer 17.10: on a running version of 17.0, the test 17.0 >= 17.1 fails
        ' and ANNOAUTOSCALE is left out. On 17.2 both bounds hold (17.2 >= 17.1 and 17.2 <= 19.1),
        ' so it is included.
        Res.Add("17.10,19.10,N,E,ANNOAUTOSCALE")
        ' When MinVer equals MaxVer, as in "19.10,19.10", the entry is returned only when the
        ' running version compares equal to that one value.
        Res.Add("19.10,19.10,N,E,ANNOMONITOR")
        Res.Add("17.10,19.10,N,B,ANNOTATIVEDWG")

        Res.Add("17.00,19.10,N,E,APBOX")
        Res.Add("17.00,19.10,N,E,APERTURE")
        Res.Add("17.00,19.10,Y,E,APSTATE")
        ' On 18.1 the test 18.1 >= 18.2 fails, so APPAUTOLOAD first appears on 18.2 and stays
        ' present through 19.1.
        Res.Add("18.20,19.10,N,E,APPAUTOLOAD")
        Res.Add("18.10,19.10,N,E,APPLYGLOBALOPACITIES")
        Res.Add("17.00,19.10,Y,D,APPROXNUMOBJECTS")

        ' ARRAYASSOCIATIVITY is one of a number of entries with both bounds at 19.10. On 18.2 it
        ' is absent because 18.2 is below MinVer 19.1.
        Res.Add("19.10,19.10,N,E,ARRAYASSOCIATIVITY")
        Res.Add("18.20,19.10,N,E,ARRAYEDITSTATE")
        Res.Add("18.20,19.10,N,E,ARRAYTYPE")
        ' The Y flag sets RedOnl True. Being read-only does not affect whether a variable is in a
        ' dictionary, because only version and scope decide that. Callers have to read RedOnl
        ' themselves.
        Res.Add("17.00,19.10,Y,E,AREA")
        ' With MaxVer 17.20, ASSISTSTATE is returned on 17.0, 17.1 and 17.2 but not on 18.1,
        ' because 18.1 > 17.2. The same upper bound appears on DASHBOARDSTATE, the GF entries,
        ' LISPINIT, PSPROLOG, PSQUALITY and SDI.
        Res.Add("17.00,17.20,Y,E,ASSISTSTATE")
        Res.Add("17.00,19.10,N,E,ATTDIA")

        Res.Add("17.10,19.10,N,E,ATTIPE")
        Res.Add("17.00,19.10,N,B,ATTMODE")
        Res.Add("17.10,19.10,N,E,ATTMULTI")
        Res.Add("17.00,19.10,N,E,ATTREQ")
        Res.Add("17.00,19.10,N,E,AUDITCTL")
        Res.Add("17.00,19.10,N,B,AUNITS")
        Res.Add("17.00,19.10,N,B,AUPREC")
        ' The upper bound is 19.00 here rather than 19.10, so on 19.10 both AUTOCOMPLETE entries
        ' drop out while the neighbouring entries remain.
        Res.Add("18.20,19.00,N,E,AUTOCOMPLETEDELAY")
        Res.Add("18.20,19.00,N,E,AUTOCOMPLETEMODE")
        Res.Add("17.10,19.10,N,E,AUTODWFPUBLISH")
        Res.Add("18.10,19.10,N,E,AUTOMATICPUB")
        Res.Add("17.00,19.10,N,E,AUTOSNAP")

        Res.Add("17.00,19.10,N,E,BACKGROUNDPLOT")
        Res.Add("17.00,19.10,Y,E,BACKZ")
        Res.Add("18.10,19.10,N,E,BACTIONBARMODE")
        Res.Add("17.00,19.10,N,E,BACTIONCOLOR")
        Res.Add("18.10,19.10,N,E,BCONSTATUSMODE")

        Res.Add("17.00,19.10,N,E,BDEPENDENCYHIGHLIGHT")
        Res.Add("17.00,19.10,N,E,BGRIPOBJCOLOR")
        Res.Add("17.00,19.10,N,E,BGRIPOBJSIZE")
        Res.Add("17.00,19.10,N,E,BINDTYPE")
        ' MaxVer 18.10 keeps BLIPMODE on 18.1 and drops it on 18.2, where 18.2 <= 18.1 is false.
        ' The upper bound is inclusive, so equality with the running version still passes.
        Res.Add("17.00,18.10,N,E,BLIPMODE")
        Res.Add("17.00,19.10,N,E,BLOCKEDITLOCK")
        Res.Add("17.00,19.10,Y,E,BLOCKEDITOR")
        Res.Add("18.10,19.10,Y,E,BLOCKTESTWINDOW")
        Res.Add("17.00,19.10,N,E,BPARAMETERCOLOR")
        Res.Add("17.00,19.10,N,E,BPARAMETERFONT")
        Res.Add("17.00,19.10,N,E,BPARAMETERSIZE")
        Res.Add("18.10,19.10,N,E,BPTEXTHORIZONTAL")
        Res.Add("17.00,19.10,N,E,BTMARKDISPLAY")
        Res.Add("17.00,19.10,N,E,BVMODE")

        ' CACHEMAXFILES and CACHEMAXTOTALSIZE share the range 19.10,19.10. Both are absent on
        ' every version below 19.1, and on 19.1 both appear in GetSysVarNames only.
        Res.Add("19.10,19.10,N,E,CACHEMAXFILES")
        Res.Add("19.10,19.10,N,E,CACHEMAXTOTALSIZE")
        Res.Add("17.00,19.10,N,E,CALCINPUT")
        Res.Add("17.00,19.10,N,B,CAMERADISPLAY")
        Res.Add("17.00,19.10,N,B,CAMERAHEIGHT")

        Res.Add("17.10,19.10,N,B,CANNOSCALE")
        ' CANNOSCALEVALUE and CANNOSCALE are separate keys. This one is Y,E and lands only in the
        ' application dictionary as read-only, while CANNOSCALE, being N,B, lands in both
        ' dictionaries as writable.
        Res.Add("17.10,19.10,Y,E,CANNOSCALEVALUE")
        Res.Add("18.10,19.10,N,E,CCONSTRAINTFORM")
        Res.Add("17.00,19.10,Y,E,CDATE")

        Res.Add("17.00,19.10,N,B,CECOLOR")
        Res.Add("17.00,19.10,N,B,CELTSCALE")
        Res.Add("17.00,19.10,N,B,CELTYPE")
        Res.Add("17.00,19.10,N,B,CELWEIGHT")
        Res.Add("17.00,19.10,N,E,CENTERMT")
        Res.Add("18.10,19.10,N,B,CETRANSPARENCY")
        Res.Add("19.10,19.10,N,E,CGEOCS")
        Res.Add("17.00,19.10,N,B,CHAMFERA")
        Res.Add("17.00,19.10,N,B,CHAMFERB")
        Res.Add("17.00,19.10,N,B,CHAMFERC")
        Res.Add("17.00,19.10,N,B,CHAMFERD")
        Res.Add("17.00,19.10,N,E,CHAMMODE")
        Res.Add("17.00,19.10,N,E,CIRCLERAD")
        Res.Add("18.10,19.10,N,E,CLASSICKEYS")
        Res.Add("17.00,19.10,N,E,CLAYER")
        Res.Add("19.10,19.10,N,E,CLAYOUT")
        Res.Add("17.00,19.10,Y,E,CLEANSCREENSTATE")

        Res.Add("19.10,19.10,N,E,CLIPROMPTLINES")
        Res.Add("19.10,19.10,N,E,CLIPROMPTUPDATE")
        Res.Add("17.00,19.10,Y,E,CLISTATE")

        Res.Add("17.00,19.10,N,E,CMATERIAL")
        Res.Add("17.00,19.10,Y,E,CMDACTIVE")
        Res.Add("17.00,19.10,N,E,CMDDIA")
        Res.Add("17.00,19.10,N,E,CMDECHO")
        Res.Add("17.00,19.10,N,E,CMDINPUTHISTORYMAX")
        Res.Add("17.00,19.10,Y,E,CMDNAMES")

        Res.Add("17.10,19.10,N,E,CMLEADERSTYLE")
        Res.Add("17.00,19.10,N,B,CMLJUST")
        Res.Add("17.00,19.10,N,B,CMLSCALE")
        Res.Add("17.00,19.10,N,E,CMLSTYLE")
        Res.Add("17.00,19.10,N,E,COMPASS")

        Res.Add("18.10,19.10,N,E,CONSTRAINTBARDISPLAY")
        Res.Add("18.10,19.10,N,E,CONSTRAINTBARMODE")
        Res.Add("18.10,19.10,N,E,CONSTRAINTINFER")
        Res.Add("18.10,19.10,N,E,CONSTRAINTNAMEFORMAT")
        Res.Add("18.10,19.10,Y,E,CONSTRAINTRELAX")
        Res.Add("18.10,19.10,N,E,CONSTRAINTSOLVEMODE")
        Res.Add("18.20,19.10,Y,E,CONTENTEXPLORERSTATE")
        Res.Add("17.00,19.10,N,E,COORDS")
        Res.Add("17.10,19.10,N,E,COPYMODE")
        Res.Add("17.00,19.10,Y,E,CPLOTSTYLE")
        Res.Add("17.00,19.10,Y,E,CPROFILE")
        Res.Add("17.00,19.10,N,E,CROSSINGAREACOLOR")
        Res.Add("17.00,19.10,N,E,CSHADOW")
        Res.Add("17.00,19.10,Y,E,CTAB")
        Res.Add("17.00,19.10,N,E,CTABLESTYLE")

        Res.Add("18.10,19.10,N,E,CULLINGOBJ")
        Res.Add("18.10,19.10,N,E,CULLINGOBJSELECTION")
        Res.Add("17.00,19.10,N,E,CURSORSIZE")
        Res.Add("17.00,19.10,N,E,CVPORT")

        ' Like ASSISTSTATE, this entry has MaxVer 17.20, so it drops out from 18.1 onward while
        ' most neighbouring entries continue to 19.10.
        Res.Add("17.00,17.20,Y,E,DASHBOARDSTATE")
        Res.Add("17.10,19.10,N,E,DATALINKNOTIFY")
        Res.Add("17.00,19.10,Y,E,DATE")
        ' The second of the two 15.05 entries. On 17.0 and later it is returned alongside
        ' everything else whose range covers the running version.
        Res.Add("15.05,19.10,Y,E,DBCSTATE")
        Res.Add("17.00,19.10,N,E,DBLCLKEDIT")
        Res.Add("17.00,19.10,Y,E,DBMOD")
        Res.Add("17.00,19.10,N,E,DCTCUST")
        Res.Add("17.00,19.10,N,E,DCTMAIN")

        Res.Add("18.10,19.10,N,E,DEFAULTGIZMO")
        Res.Add("17.00,19.10,N,E,DEFAULTLIGHTING")
        Res.Add("17.00,19.10,N,E,DEFAULTLIGHTINGTYPE")
        Res.Add("17.00,19.10,N,E,DEFLPLSTYLE")
        Res.Add("17.00,19.10,N,E,DEFPLSTYLE")
        Res.Add("17.00,19.10,N,E,DELOBJ")
        Res.Add("17.00,19.10,N,E,DEMANDLOAD")

        Res.Add("19.10,19.10,N,E,DESIGNFEEDSTATE")
        Res.Add("17.10,19.10,N,E,DGNFRAME")
        Res.Add("18.20,19.10,N,E,DGNIMPORTMODE")
        Res.Add("17.10,19.10,N,E,DGNOSNAP")
        Res.Add("17.00,19.10,Y,E,DIASTAT")
        Res.Add("18.10,19.10,Y,E,DIGITIZER")

        Res.Add("17.00,19.10,N,B,DIMADEC")
        Res.Add("17.00,19.10,N,B,DIMALT")
        Res.Add("17.00,19.10,N,B,DIMALTD")
        Res.Add("17.00,19.10,N,B,DIMALTF")
        Res.Add("17.00,19.10,N,B,DIMALTRND")
        Res.Add("17.00,19.10,N,B,DIMALTTD")
        Res.Add("17.00,19.10,N,B,DIMALTTZ")
        Res.Add("17.00,19.10,N,B,DIMALTU")
        Res.Add("17.00,19.10,N,B,DIMALTZ")
        Res.Add("17.10,19.10,Y,E,DIMANNO")
        Res.Add("17.00,19.10,N,B,DIMAPOST")
        Res.Add("17.00,19.10,N,B,DIMARCSYM")
        Res.Add("17.00,19.10,N,B,DIMASO")
        Res.Add("17.00,19.10,N,B,DIMASSOC")
        Res.Add("17.00,19.10,N,B,DIMASZ")
        Res.Add("17.00,19.10,N,B,DIMATFIT")
        Res.Add("17.00,19.10,N,B,DIMAUNIT")
        Res.Add("17.00,19.10,N,B,DIMAZIN")
        Res.Add("17.00,19.10,N,B,DIMBLK")
        Res.Add("17.00,19.10,N,B,DIMBLK1")
        Res.Add("17.00,19.10,N,B,DIMBLK2")
        Res.Add("17.00,19.10,N,B,DIMCEN")
        Res.Add("17.00,19.10,N,B,DIMCLRD")
        Res.Add("17.00,19.10,N,B,DIMCLRE")
        Res.Add("17.00,19.10,N,B,DIMCLRT")
        Res.Add("18.10,19.10,N,E,DIMCONSTRAINTICON")
        Res.Add("19.10,19.10,N,E,DIMCONTINUEMODE")
        Res.Add("17.00,19.10,N,B,DIMDEC")
        Res.Add("17.00,19.10,N,B,DIMDLE")
        Res.Add("17.00,19.10,N,B,DIMDLI")
        Res.Add("17.00,19.10,N,B,DIMDSEP")
        Res.Add("17.00,19.10,N,B,DIMEXE")
        Res.Add("17.00,19.10,N,B,DIMEXO")
        ' Most DIM entries in this block are B, but this one is E. DIMFIT is therefore a key in
        ' GetSysVarNames and never in GetDbsVarNames, whatever the version.
        Res.Add("17.00,19.10,N,E,DIMFIT") 'Obsolete version 13
        Res.Add("17.00,19.10,N,B,DIMFRAC")
        Res.Add("17.00,19.10,N,E,DIMFXL")
        Res.Add("17.00,19.10,N,E,DIMFXLON")
        Res.Add("17.00,19.10,N,B,DIMGAP")
        Res.Add("17.00,19.10,N,B,DIMJOGANG")
        Res.Add("17.00,19.10,N,B,DIMJUST")
        Res.Add("17.00,19.10,N,B,DIMLDRBLK")
        Res.Add("17.00,19.10,N,B,DIMLFAC")
        Res.Add("17.00,19.10,N,B,DIMLIM")
        Res.Add("17.00,19.10,N,B,DIMLTEX1")
        Res.Add("17.00,19.10,N,B,DIMLTEX2")
        Res.Add("17.00,19.10,N,B,DIMLTYPE")
        Res.Add("17.00,19.10,N,B,DIMLUNIT")
        Res.Add("17.00,19.10,N,B,DIMLWD")
        Res.Add("17.00,19.10,N,B,DIMLWE")
        Res.Add("17.00,19.10,N,B,DIMPOST")
        Res.Add("17.00,19.10,N,B,DIMRND")
        Res.Add("17.00,19.10,N,B,DIMSAH")
        Res.Add("17.00,19.10,N,B,DIMSCALE")
        Res.Add("17.00,19.10,N,B,DIMSD1")
        Res.Add("17.00,19.10,N,B,DIMSD2")
        Res.Add("17.00,19.10,N,B,DIMSE1")
        Res.Add("17.00,19.10,N,B,DIMSE2")
        Res.Add("17.00,19.10,N,B,DIMSHO")
        Res.Add("17.00,19.10,N,B,DIMSOXD")
        ' Y with scope E gives RedOnl True and only EdtRes True. DIMSTYLE is therefore reported as
        ' a read-only application variable and does not appear among the drawing-stored names.
        Res.Add("17.00,19.10,Y,E,DIMSTYLE") 'Not documented in version 2020. Assuming it has not changed
        Res.Add("17.00,19.10,N,B,DIMTAD")
        Res.Add("17.00,19.10,N,B,DIMTDEC")
        Res.Add("17.00,19.10,N,B,DIMTFAC")
        Res.Add("17.00,19.10,N,B,DIMTFILL")
        Res.Add("17.00,19.10,N,B,DIMTFILLCLR")
        Res.Add("17.00,19.10,N,B,DIMTIH")
        Res.Add("17.00,19.10,N,B,DIMTIX")
        Res.Add("17.00,19.10,N,B,DIMTM")
        Res.Add("17.00,19.10,N,B,DIMTMOVE")
        Res.Add("17.00,19.10,N,B,DIMTOFL")
        Res.Add("17.00,19.10,N,B,DIMTOH")
        Res.Add("17.00,19.10,N,B,DIMTOL")
        Res.Add("17.00,19.10,N,B,DIMTOLJ")
        Res.Add("17.00,19.10,N,B,DIMTP")
        Res.Add("17.00,19.10,N,B,DIMTSZ")
        Res.Add("17.00,19.10,N,B,DIMTVP")
        ' Scope E again separates this entry from the B dimension entries around it. Moving it to
        ' B would put DIMTXSTY into the drawing dictionary as well, and since no other line uses
        ' this name, that would cause no duplicate key.
        Res.Add("17.00,19.10,N,E,DIMTXSTY") 'Changed. Obsolete version 9
        Res.Add("17.00,19.10,N,B,DIMTXT")
        Res.Add("18.10,19.10,N,E,DIMTXTDIRECTION")
        Res.Add("17.00,19.10,N,B,DIMTZIN")
        Res.Add("17.00,19.10,N,E,DIMUNIT") 'Obsolete version 13
        Res.Add("17.00,19.10,N,B,DIMUPT")
        Res.Add("17.00,19.10,N,B,DIMZIN")

        Res.Add("17.00,19.10,N,B,DISPSILH")
        Res.Add("17.00,19.10,Y,E,DISTANCE")

        Res.Add("18.10,19.10,N,E,DIVMESHBOXHEIGHT")
        Res.Add("18.10,19.10,N,E,DIVMESHBOXLENGTH")
        Res.Add("18.10,19.10,N,E,DIVMESHBOXWIDTH")
        Res.Add("18.10,19.10,N,E,DIVMESHCONEAXIS")
        Res.Add("18.10,19.10,N,E,DIVMESHCONEBASE")
        Res.Add("18.10,19.10,N,E,DIVMESHCONEHEIGHT")
        Res.Add("18.10,19.10,N,E,DIVMESHCYLAXIS")
        Res.Add("18.10,19.10,N,E,DIVMESHCYLBASE")
        Res.Add("18.10,19.10,N,E,DIVMESHCYLHEIGHT")
        Res.Add("18.10,19.10,N,E,DIVMESHPYRBASE")
        Res.Add("18.10,19.10,N,E,DIVMESHPYRHEIGHT")
        Res.Add("18.10,19.10,N,E,DIVMESHPYRLENGTH")
        Res.Add("18.10,19.10,N,E,DIVMESHSPHEREAXIS")
        Res.Add("18.10,19.10,N,E,DIVMESHSPHEREHEIGHT")
        Res.Add("18.10,19.10,N,E,DIVMESHTORUSSECTION")
        Res.Add("18.10,19.10,N,E,DIVMESHTORUSPATH")
        Res.Add("18.10,19.10,N,E,DIVMESHWEDGEBASE")
        Res.Add("18.10,19.10,N,E,DIVMESHWEDGEHEIGHT")
        Res.Add("18.10,19.10,N,E,DIVMESHWEDGELENGTH")
        Res.Add("18.10,19.10,N,E,DIVMESHWEDGESLOPE")
        Res.Add("18.10,19.10,N,E,DIVMESHWEDGEWIDTH")
        Res.Add("17.00,19.10,N,E,DONUTID")
        Res.Add("17.00,19.10,N,E,DONUTOD")
        Res.Add("17.00,19.10,N,E,DRAGMODE")
        Res.Add("17.00,19.10,N,E,DRAGP1")
        Res.Add("17.00,19.10,N,E,DRAGP2")
        Res.Add("17.00,19.10,N,B,DRAGVS")
        Res.Add("17.00,19.10,N,B,DRAWORDERCTL")
        Res.Add("17.00,19.10,Y,E,DRSTATE")
        Res.Add("17.00,19.10,N,E,DTEXTED")

        Res.Add("17.00,19.10,N,E,DWFFRAME")
        Res.Add("17.00,19.10,N,E,DWFOSNAP")
        Res.Add("17.00,19.10,N,E,DWGCHECK")
        Res.Add("17.00,19.10,Y,E,DWGCODEPAGE")
        Res.Add("17.00,19.10,Y,E,DWGNAME")
        Res.Add("17.00,19.10,Y,E,DWGPREFIX")
        Res.Add("17.00,19.10,Y,E,DWGTITLED")
        Res.Add("17.10,19.10,N,B,DXEVAL")

        Res.Add("18.10,19.10,N,E,DYNCONSTRAINTDISPLAY")
        Res.Add("17.00,19.10,N,E,DYNDIGRIP")
        Res.Add("17.00,19.10,N,E,DYNDIVIS")
        Res.Add("18.20,19.10,N,E,DYNINFOTIPS")
        Res.Add("17.00,19.10,N,E,DYNMODE")
        Res.Add("17.00,19.10,N,E,DYNPICOORDS")
        Res.Add("17.00,19.10,N,E,DYNPIFORMAT")
        Res.Add("17.00,19.10,N,E,DYNPIVIS")
        Res.Add("17.00,19.10,N,E,DYNPROMPT")
        Res.Add("17.00,19.10,N,E,DYNTOOLTIPS")

        Res.Add("17.00,19.10,N,E,EDGEMODE")
        ' ELEVATION is a B entry, so the same name appears in both dictionaries. This is allowed
        ' because each dictionary is built by a separate call with its own Res.
        Res.Add("17.00,19.10,N,B,ELEVATION")
        Res.Add("17.00,19.10,N,D,ENDCAPS")
        Res.Add("17.00,19.10,Y,E,ENTERPRISEMENU")
        Res.Add("18.10,19.10,N,E,ERHIGHLIGHT")
        Res.Add("17.00,19.10,Y,E,ERSTATE")
        Res.Add("17.00,19.10,N,E,EXPERT")
        Res.Add("17.00,19.10,N,E,EXPLMODE")
        ' A variable can be both read-only and B. EXTMAX gets RedOnl True, DbsRes True and EdtRes
        ' True, and so appears as read-only in both dictionaries.
        Res.Add("17.00,19.10,Y,B,EXTMAX")
        Res.Add("17.00,19.10,Y,B,EXTMIN")
        ' RedOnl comes only from the flag field, so with N this variable is reported as writable
        ' whatever the comment says.
        Res.Add("17.00,19.10,N,E,EXTNAMES") 'Read-only. I want it changeble

        Res.Add("18.10,19.10,N,E,FACETERDEVNORMAL")
        Res.Add("17.00,19.10,N,E,FACETRATIO")
        Res.Add("17.00,19.10,N,B,FACETRES")
        Res.Add("18.10,19.10,N,E,FACETERDEVSURFACE")
        Res.Add("18.10,19.10,N,E,FACETERGRIDRATIO")
        Res.Add("18.10,19.10,N,E,FACETERMAXEDGELENGTH")
        Res.Add("18.10,19.10,N,E,FACETERMAXGRID")
        Res.Add("18.10,19.10,N,E,FACETERMESHTYPE")
        Res.Add("18.10,19.10,N,E,FACETERMINUGRID")
        Res.Add("18.10,19.10,N,E,FACETERMINVGRID")
        Res.Add("18.10,19.10,N,E,FACETERPRIMITIVEMODE")
        Res.Add("18.10,19.10,N,E,FACETERSMOOTHLEV")
        ' MinVer 17.00 is above MaxVer 13.00, so no running version satisfies both bounds and this
        ' entry is never returned.
        Res.Add("17.00,13.00,N,E,FFLIMIT") 'Obsolete version 14

        Res.Add("17.00,19.10,N,E,FIELDDISPLAY")
        Res.Add("17.00,19.10,N,E,FIELDEVAL")
        Res.Add("17.00,19.10,N,E,FILEDIA")
        ' Scope D puts FILENAME in GetDbsVarNames only, and the Y flag marks it read-only there.
        ' The trailing text after the apostrophe is a Visual Basic comment and is not part of the
        ' string.
        Res.Add("17.00,19.10,Y,D,FILENAME") 'Undocumented. I don't want it in database
        ' On 19.1, FILETABPREVIEW and FILETABSTATE come back read-only and FILETABTHUMBHOVER comes
        ' back writable. On 18.2 all three are absent.
        Res.Add("19.10,19.10,Y,E,FILETABPREVIEW")
        Res.Add("19.10,19.10,Y,E,FILETABSTATE")
        Res.Add("19.10,19.10,N,E,FILETABTHUMBHOVER")


        Res.Add("17.00,19.10,N,B,FILLETRAD")
        Res.Add("18.10,19.10,N,E,FILLETRAD3D")

        Res.Add("17.00,19.10,N,B,FILLMODE")
        Res.Add("17.00,19.10,N,D,FINGERPRINTGUID")

        Res.Add("17.00,19.10,N,E,FONTALT")
        Res.Add("17.00,19.10,N,E,FONTMAP")

        Res.Add("18.10,19.10,N,E,FRAME")
        Res.Add("18.20,19.10,N,E,FRAMESELECTION")
        Res.Add("17.00,19.10,Y,E,FRONTZ")

        Res.Add("17.00,19.10,Y,E,FULLOPEN")
        Res.Add("17.00,19.10,N,E,FULLPLOTPATH")

        Res.Add("19.10,19.10,N,E,GEOMARKPOSITIONSIZE")
        ' The seven GF entries share the range 17.00 to 17.20 and the scope E. On 17.x they appear
        ' in GetSysVarNames, and from 18.1 onward none of them is returned.
        Res.Add("17.00,17.20,N,E,GFANG")
        Res.Add("17.00,17.20,N,E,GFCLR1")
        Res.Add("17.00,17.20,N,E,GFCLR2")
        Res.Add("17.00,17.20,N,E,GFCLRLUM")
        Res.Add("17.00,17.20,N,E,GFCLRSTATE")
        Res.Add("17.00,17.20,N,E,GFNAME")
        Res.Add("17.00,17.20,N,E,GFSHIFT")
        Res.Add("18.10,19.10,N,E,GLOBALOPACITY")
        Res.Add("17.00,19.10,N,E,GRIDDISPLAY")
        Res.Add("17.00,19.10,N,E,GRIDMAJOR")
        Res.Add("17.00,19.10,N,E,GRIDMODE")
        Res.Add("17.00,19.10,N,E,GRIDUNIT")
        Res.Add("18.10,19.10,N,E,GRIDSTYLE")
        Res.Add("17.00,19.10,N,E,GRIPBLOCK")
        Res.Add("17.00,19.10,N,E,GRIPCOLOR")
        Res.Add("18.10,19.10,N,E,GRIPCONTOUR")
        Res.Add("17.00,19.10,N,E,GRIPDYNCOLOR")
        Res.Add("17.00,19.10,N,E,GRIPHOT")
        Res.Add("17.00,19.10,N,E,GRIPHOVER")
        Res.Add("18.10,19.10,N,E,GRIPMULTIFUNCTIONAL")
        Res.Add("17.00,19.10,N,E,GRIPOBJLIMIT")
        Res.Add("17.00,19.10,N,E,GRIPS")
        Res.Add("17.00,19.10,N,E,GRIPSIZE")
        Res.Add("18.10,19.10,N,E,GRIPSUBOBJMODE")
        Res.Add("17.00,19.10,N,E,GRIPTIPS")
        Res.Add("18.20,19.10,N,E,GROUPDISPLAYMODE")

        Res.Add("17.00,19.10,N,E,GTAUTO")
        Res.Add("17.00,19.10,N,E,GTDEFAULT")
        Res.Add("17.00,19.10,N,E,GTLOCATION")

        Res.Add("17.00,19.10,N,B,HALOGAP")
        ' A writable D entry. HANDSEED is returned only by GetDbsVarNames, with RedOnl False, on
        ' every version from 17.0 to 19.1.
        Res.Add("17.00,19.10,N,D,HANDSEED")
        Res.Add("17.00,19.10,Y,E,HANDLES")
        Res.Add("18.10,19.10,N,E,HELPPREFIX")
        Res.Add("17.00,19.10,N,E,HIDEPRECISION")
        Res.Add("17.00,19.10,N,E,HIDETEXT")

        Res.Add("17.00,19.10,N,E,HIGHLIGHT")
        Res.Add("18.10,19.10,N,E,HPANNOTATIVE")
        Res.Add("17.00,19.10,N,E,HPANG")
        Res.Add("17.00,19.10,N,E,HPASSOC")
        Res.Add("18.10,19.10,N,E,HPBACKGROUNDCOLOR")
        Res.Add("17.00,19.10,N,E,HPBOUND") 'Read only. It should not be
        Res.Add("18.10,19.10,N,E,HPBOUNDRETAIN")
        Res.Add("18.10,19.10,N,E,HPCOLOR")
        Res.Add("18.10,19.10,N,E,HPDLGMODE")
        Res.Add("17.00,19.10,N,E,HPDOUBLE")
        Res.Add("17.00,19.10,N,E,HPDRAWORDER")
        Res.Add("17.00,19.10,N,E,HPGAPTOL")
        Res.Add("17.00,19.10,N,E,HPINHERIT")
        Res.Add("18.10,19.10,N,E,HPISLANDDETECTION")
        Res.Add("18.10,19.10,N,E,HPISLANDDETECTIONMODE")
        Res.Add("18.10,19.10,N,E,HPLAYER")
        Res.Add("17.10,19.10,N,E,HPMAXLINES")
        Res.Add("17.00,19.10,N,E,HPNAME")
        Res.Add("17.00,19.10,N,E,HPOBJWARNING")
        Res.Add("17.00,19.10,N,E,HPORIGIN")
        Res.Add("17.00,19.10,N,E,HPORIGINMODE")
        Res.Add("19.10,19.10,Y,E,HPPICKMODE")
        Res.Add("18.10,19.10,N,E,HPQUICKPREVIEW")
        Res.Add("18.20,19.10,N,E,HPQUICKPREVTIMEOUT")
        Res.Add("17.00,19.10,N,E,HPSCALE")
        Res.Add("17.00,19.10,N,E,HPSEPARATE")
        Res.Add("17.00,19.10,N,E,HPSPACE")
        Res.Add("18.10,19.10,N,E,HPTRANSPARENCY")

        Res.Add("17.00,19.10,N,B,HYPERLINKBASE")

        ' MinVer 18.00 lies between the 17.20 and 18.10 values used elsewhere. On a running
        ' version of 18.0, IMAGEFRAME and THUMBSIZE are included, while entries starting at 18.10
        ' are not yet included.
        Res.Add("18.00,19.10,N,E,IMAGEFRAME")
        Res.Add("17.00,19.10,N,E,IMAGEHLT")
        Res.Add("17.00,19.10,N,E,IMPLIEDFACE")
        Res.Add("17.00,19.10,N,E,INDEXCTL")
        Res.Add("17.00,19.10,N,E,INETLOCATION")
        Res.Add("17.00,19.10,N,E,INPUTHISTORYMODE")
        Res.Add("19.10,19.10,N,E,INPUTSEARCHDELAY")
        Res.Add("17.00,19.10,N,B,INSBASE")
        Res.Add("17.00,19.10,N,E,INSNAME")
        Res.Add("17.00,19.10,N,B,INSUNITS")
        Res.Add("17.00,19.10,N,E,INSUNITSDEFSOURCE")
        Res.Add("17.00,19.10,N,E,INSUNITSDEFTARGET")
        Res.Add("17.00,19.10,N,E,INTELLIGENTUPDATE")
        Res.Add("17.00,19.10,N,B,INTERFERECOLOR")
        Res.Add("17.00,19.10,N,E,INTERFEREOBJVS")
        Res.Add("17.00,19.10,N,E,INTERFEREVPVS")
        Res.Add("17.00,19.10,N,D,INTERSECTCOLOR")
        Res.Add("17.00,19.10,N,D,INTERSECTDISPLAY")
        Res.Add("17.00,19.10,N,E,INTERSECTIONCOLOR")
        Res.Add("17.00,19.10,N,E,INTERSECTIONDISPLAY")
        Res.Add("17.00,19.10,N,E,ISAVEBAK")
        Res.Add("17.00,19.10,N,E,ISAVEPERCENT")
        ' Y,D gives a read-only entry that only the drawing dictionary receives. ISPARTIALLYOPENED
        ' on the next line follows the same pattern.
        Res.Add("17.00,19.10,Y,D,ISEMR")
        Res.Add("17.00,19.10,Y,D,ISPARTIALLYOPENED")
        Res.Add("17.00,19.10,N,B,ISOLINES")

        Res.Add("17.00,19.10,N,D,JOINSTYLE")

        Res.Add("18.10,19.10,N,E,LARGEOBJECTSUPPORT")
        Res.Add("17.00,19.10,Y,E,LASTANGLE")
        Res.Add("17.00,19.10,N,E,LASTPOINT")
        Res.Add("17.00,19.10,Y,E,LASTPROMPT")
        Res.Add("17.00,19.10,Y,D,LASTSAVEDASMAINTENANCEVERSION")
        Res.Add("17.00,19.10,Y,D,LASTSAVEDASVERSION")
        ' B scope: LATITUDE appears in both dictionaries, with writable flags in each.
        Res.Add("17.00,19.10,N,B,LATITUDE")
        Res.Add("17.10,19.10,N,E,LAYEREVAL")
        Res.Add("17.00,19.10,N,E,LAYERFILTERALERT")
        Res.Add("17.10,19.10,N,E,LAYERNOTIFY")
        Res.Add("17.10,19.10,N,E,LAYLOCKFADECTL")
        Res.Add("18.20,19.10,N,E,LAYOUTCREATEVIEWPORT")
        Res.Add("17.00,19.10,N,E,LAYOUTREGENCTL")
        Res.Add("17.00,19.10,N,E,LEGACYCTRLPICK")
        Res.Add("17.00,19.10,Y,B,LENSLENGTH")
        Res.Add("17.00,19.10,N,B,LIGHTGLYPHDISPLAY")
        Res.Add("17.10,19.10,N,B,LIGHTINGUNITS")
        Res.Add("17.00,19.10,Y,E,LIGHTLISTSTATE")
        Res.Add("17.10,19.10,N,B,LIGHTSINBLOCKS")
        Res.Add("17.00,19.10,N,B,LIMCHECK")
        Res.Add("17.00,19.10,N,B,LIMMAX")
        Res.Add("17.00,19.10,N,B,LIMMIN")
        Res.Add("17.10,19.10,N,E,LINEARBRIGHTNESS")
        Res.Add("17.10,19.10,N,E,LINEARCONTRAST")
        Res.Add("17.00,19.10,N,D,LINEWEIGHTDISPLAY")
        ' Upper bound 17.20, so LISPINIT is returned only on 17.x versions and only in
        ' GetSysVarNames.
        Res.Add("17.00,17.20,N,E,LISPINIT")
        Res.Add("17.00,19.10,Y,E,LOCALE")
        Res.Add("17.00,19.10,Y,E,LOCALROOTPREFIX")
        Res.Add("17.00,19.10,N,E,LOCKUI")
        Res.Add("17.00,19.10,N,E,LOFTANG1")
        Res.Add("17.00,19.10,N,E,LOFTANG2")
        Res.Add("17.00,19.10,N,E,LOFTMAG1")
        Res.Add("17.00,19.10,N,E,LOFTMAG2")
        Res.Add("17.00,19.10,N,E,LOFTNORMALS")
        Res.Add("17.00,19.10,N,E,LOFTPARAM")
        Res.Add("17.10,19.10,N,E,LOGEXPBRIGHTNESS")
        Res.Add("17.10,19.10,N,E,LOGEXPCONTRAST")
        Res.Add("17.10,19.10,N,E,LOGEXPDAYLIGHT")
        Res.Add("17.10,19.10,N,E,LOGEXPMIDTONES")
        Res.Add("17.00,19.10,N,E,LOGFILEMODE")
        Res.Add("17.00,19.10,Y,E,LOGFILENAME")
        Res.Add("17.00,19.10,N,E,LOGFILEPATH")
        Res.Add("17.00,19.10,Y,E,LOGINNAME")
        Res.Add("17.00,19.10,N,B,LONGITUDE")

        Res.Add("17.00,19.10,N,B,LTSCALE")
        Res.Add("17.00,19.10,N,B,LUNITS")
        Res.Add("17.00,19.10,N,B,LUPREC")
        Res.Add("17.00,19.10,N,E,LWDEFAULT")
        Res.Add("17.00,19.10,N,E,LWDISPLAY")
        Res.Add("17.00,19.10,N,E,LWUNITS")

        ' Read-only and drawing-stored. MAINTENANCERELEASEVERSION appears in GetDbsVarNames alone.
        Res.Add("17.00,19.10,Y,D,MAINTENANCERELEASEVERSION")
        Res.Add("18.10,19.10,N,E,MATBROWSERSTATE")
        Res.Add("18.10,19.10,Y,E,MATEDITORSTATE")
        ' MinVer equals MaxVer, so this entry is returned only on a running version equal to 18.10
        ' and is absent on 19.10.
        Res.Add("18.10,18.10,Y,E,MATERIALSPATH") 'read only & Obsolete version 2019
        ' With MaxVer 18.10, MATSTATE is present from 17.0 through 18.1 and absent on 18.2 and
        ' 19.1.
        Res.Add("17.00,18.10,N,E,MATSTATE") 'Obsolete version 2019
        Res.Add("17.00,19.10,N,B,MAXACTVP")
        Res.Add("17.00,19.10,N,E,MAXSORT")
        Res.Add("18.10,19.10,Y,E,MAXTOUCHES")

        Res.Add("17.00,19.10,N,E,MBUTTONPAN")
        ' MEASUREMENT is listed again two lines down as an application entry. The two coexist
        ' because this one is D, which goes only to GetDbsVarNames, and the other is E, which goes
        ' only to GetSysVarNames. If either became B, one dictionary would receive two MEASUREMENT
        ' keys and Dictionary.Add would throw.
        Res.Add("17.00,19.10,N,D,MEASUREMENT")
        Res.Add("17.00,19.10,N,E,MEASUREINIT")
        Res.Add("17.00,19.10,N,E,MEASUREMENT")
        Res.Add("17.00,19.10,Y,D,MENU")
        Res.Add("17.00,19.10,N,E,MENUCTL")
        Res.Add("17.00,19.10,N,E,MENUECHO")
        Res.Add("17.00,19.10,Y,E,MENUNAME")


        Res.Add("18.10,19.10,N,E,MESHTYPE")

        Res.Add("18.10,19.10,N,E,MIRRHATCH")
        Res.Add("17.00,19.10,N,B,MIRRTEXT")
        Res.Add("17.00,19.10,N,E,MODEMACRO")
        Res.Add("17.10,19.10,N,B,MSLTSCALE")
        ' An E entry whose range is 17.00 to 19.10. It appears in GetSysVarNames on every version
        ' from 17.0 to 19.1, whatever its trailing text says.
        Res.Add("17.00,19.10,N,E,MSOLESCALE") 'Obsolete version 14. I want it
        Res.Add("18.10,19.10,N,E,MTEXTCOLUMN")
        Res.Add("17.00,19.10,N,E,MTEXTED")
        Res.Add("17.00,19.10,N,E,MTEXTFIXED")
        Res.Add("17.00,19.10,N,E,MTJIGSTRING")
        Res.Add("17.00,19.10,Y,E,MYDOCUMENTSPREFIX")
        Res.Add("18.10,19.10,N,E,NAVBARDISPLAY")
        Res.Add("18.10,19.10,N,E,NAVVCUBEDISPLAY")
        Res.Add("17.00,19.10,N,E,NOMUTT") 'Undocumented
        Res.Add("17.00,19.10,N,B,NORTHDIRECTION")
        Res.Add("17.00,19.10,Y,D,NUMBEROFSAVES")

        Res.Add("18.10,19.10,N,E,OBJECTISOLATIONMODE")
        Res.Add("17.00,19.10,N,B,OBSCUREDCOLOR")
        Res.Add("17.00,19.10,N,E,OBSCUREDLTYPE")
        Res.Add("17.00,19.10,N,E,OFFSETDIST") 'Obsolete version 13
        Res.Add("17.00,19.10,N,E,OFFSETGAPTYPE")
        Res.Add("17.00,19.10,N,E,OLEFRAME")
        Res.Add("17.00,19.10,N,E,OLEHIDE")
        Res.Add("17.00,19.10,N,E,OLEQUALITY")
        Res.Add("17.00,19.10,N,B,OLESTARTUP") 'Undocumented
        Res.Add("19.10,19.10,Y,E,ONLINEDOCMODE")
        Res.Add("19.10,19.10,Y,E,ONLINEDOCUMENTS")
        Res.Add("19.10,19.10,N,E,ONLINESYNCTIME")
        Res.Add("17.00,19.10,Y,D,ORIGINALFILEMAINTENANCEVERSION")
        Res.Add("17.00,19.10,Y,D,ORIGINALFILENAME")
        Res.Add("17.00,19.10,Y,D,ORIGINALFILESAVEDBYMAINTENANCEVERSION")
        Res.Add("17.00,19.10,Y,D,ORIGINALFILESAVEDBYVERSION")
        Res.Add("17.00,19.10,Y,D,ORIGINALFILEVERSION")
        Res.Add("17.00,19.10,N,B,ORTHOMODE")
        Res.Add("17.00,19.10,N,E,OSMODE")
        Res.Add("17.00,19.10,N,E,OSNAPCOORD") 'Obsolete version 13
        Res.Add("17.00,19.10,N,E,OSNAPZ")
        Res.Add("17.00,19.10,N,E,OSOPTIONS")

        Res.Add("17.00,19.10,N,E,PALETTEOPAQUE")
        Res.Add("17.00,19.10,Y,D,PAPERSPACEVPORTID")
        Res.Add("17.00,19.10,N,E,PAPERUPDATE")

        Res.Add("18.10,19.10,N,E,PARAMETERCOPYMODE")
        Res.Add("18.10,19.10,Y,E,PARAMETERSSTATUS")
        Res.Add("18.10,19.10,N,B,PDFFRAME")
        Res.Add("18.10,19.10,N,E,PDFOSNAP")
        ' PDMODE and PDSIZE are both N,D, so they are writable entries found only in the drawing
        ' dictionary.
        Res.Add("17.00,19.10,N,D,PDMODE")
        Res.Add("17.00,19.10,N,D,PDSIZE")
        Res.Add("17.00,19.10,N,E,PEDITACCEPT")
        Res.Add("17.00,19.10,N,D,PELEVATION")
        ' Only the third field sets RedOnl. Here it is Y, so PERIMETER is read-only on every
        ' version in its range, and the trailing text has no effect.
        Res.Add("17.00,19.10,Y,E,PERIMETER") 'Readonly version 16
        Res.Add("17.00,19.10,N,E,PERSPECTIVE")
        Res.Add("17.10,19.10,N,E,PERSPECTIVECLIP")
        Res.Add("17.00,19.10,N,D,PEXTMAX")
        Res.Add("17.00,19.10,N,D,PEXTMIN")
        Res.Add("17.00,19.10,Y,E,PFACEVMAX") 'Readonly version 16

        Res.Add("17.00,19.10,N,E,PICKADD")
        Res.Add("17.00,19.10,N,E,PICKAUTO")
        Res.Add("17.00,19.10,N,E,PICKBOX")
        Res.Add("17.00,19.10,N,E,PICKDRAG")
        Res.Add("17.00,19.10,N,E,PICKFIRST")
        Res.Add("17.00,19.10,N,E,PICKSTYLE")
        Res.Add("17.00,19.10,N,D,PINSBASE")
        Res.Add("17.00,19.10,Y,E,PLATFORM") 'readonly version 16
        Res.Add("17.00,19.10,N,D,PLIMCHECK")
        Res.Add("17.00,19.10,N,D,PLIMMAX")
        Res.Add("17.00,19.10,N,D,PLIMMIN")
        Res.Add("17.00,19.10,N,D,PLINEELLIPSE")
        Res.Add("17.00,19.10,N,B,PLINEGEN")
        Res.Add("19.10,19.10,N,E,PLINEREVERSEWIDTHS")
        Res.Add("17.00,19.10,N,E,PLINETYPE")
        ' PLINEWID is B, so it is added to both dictionaries on 17.0 through 19.1.
        Res.Add("17.00,19.10,N,B,PLINEWID") 'Obsolete version 14

        Res.Add("17.00,19.10,N,E,PLOTOFFSET")
        Res.Add("17.00,19.10,N,E,PLOTROTMODE")
        Res.Add("17.00,19.10,Y,D,PLOTSTYLEMODE")
        Res.Add("17.00,19.10,N,D,PLOTSTYLENAMEID")
        Res.Add("18.10,19.10,N,E,PLOTTRANSPARENCYOVERRIDE")
        Res.Add("17.00,19.10,N,E,PLQUIET")

        Res.Add("18.10,19.10,N,E,POINTCLOUDAUTOUPDATE")
        Res.Add("19.10,19.10,N,E,POINTCLOUDBOUNDARY")
        Res.Add("19.10,19.10,N,E,POINTCLOUDCACHESIZE")
        Res.Add("19.10,19.10,N,E,POINTCLOUDCLIPFRAME")
        Res.Add("18.10,19.10,N,E,POINTCLOUDDENSITY")
        Res.Add("18.10,19.10,N,E,POINTCLOUDLOCK")
        Res.Add("19.10,19.10,N,E,POINTCLOUDPOINTMAX")
        Res.Add("18.10,19.10,N,E,POINTCLOUDRTDENSITY")
        Res.Add("19.10,19.10,N,E,POINTCLOUDVISRETAIN")

        Res.Add("17.00,19.10,N,E,POLARADDANG")
        Res.Add("17.00,19.10,N,E,POLARANG")
        Res.Add("17.00,19.10,N,E,POLARDIST")
        Res.Add("17.00,19.10,N,E,POLARMODE")
        Res.Add("17.00,19.10,N,E,POLYSIDES")
        Res.Add("17.00,19.10,Y,E,POPUPS")
        Res.Add("18.20,19.10,N,E,PREVIEWCREATIONTRANSPARENCY")
        Res.Add("17.00,19.10,N,E,PREVIEWEFFECT")
        Res.Add("18.10,19.10,N,E,PREVIEWFACEEFFECT")
        Res.Add("17.00,19.10,N,E,PREVIEWFILTER")
        Res.Add("17.00,19.10,Y,E,PRODUCT")
        Res.Add("17.00,19.10,Y,E,PROGRAM")
        Res.Add("17.00,19.10,N,B,PROJECTNAME")
        Res.Add("17.00,19.10,Y,E,PROJMODE")
        Res.Add("19.10,19.10,N,E,PROPERTYPREVIEW")
        Res.Add("18.20,19.10,N,E,PROPOBJLIMIT")
        Res.Add("19.10,19.10,N,E,PROPPREVTIMEOUT")
        Res.Add("17.00,19.10,N,E,PROXYGRAPHICS")
        Res.Add("17.00,19.10,N,E,PROXYNOTICE")
        Res.Add("17.00,19.10,N,E,PROXYSHOW")
        ' MaxVer 18.20 keeps PROXYWEBSEARCH on 18.2 and drops it on 19.1, where 19.1 <= 18.2 is
        ' false.
        Res.Add("17.00,18.20,N,E,PROXYWEBSEARCH")
        Res.Add("17.00,19.10,N,B,PSLTSCALE")
        Res.Add("17.00,19.10,N,E,PSOLHEIGHT")
        Res.Add("17.00,19.10,N,E,PSOLWIDTH")
        Res.Add("17.00,17.20,N,E,PSPROLOG")
        Res.Add("17.00,17.20,N,E,PSQUALITY") 'Undocumented
        Res.Add("17.00,19.10,Y,E,PSTYLEMODE")
        Res.Add("17.00,19.10,N,E,PSTYLEPOLICY")
        Res.Add("17.00,19.10,N,E,PSVPSCALE")
        Res.Add("17.00,19.10,N,E,PUBLISHALLSHEETS")
        Res.Add("17.10,19.10,N,E,PUBLISHCOLLATE")
        Res.Add("17.00,19.10,N,B,PUCSBASE")
        Res.Add("17.00,19.10,Y,D,PUCSNAME")
        Res.Add("17.00,19.10,Y,D,PUCSORG")
        Res.Add("17.00,19.10,Y,D,PUCSORTHOGRAPHIC")
        Res.Add("17.00,19.10,Y,D,PUCSXDIR")
        Res.Add("17.00,19.10,Y,D,PUCSYDIR")

        Res.Add("17.00,19.10,N,E,QCSTATE")
        Res.Add("18.10,19.10,N,E,QPMODE")

        Res.Add("17.00,19.10,N,B,QTEXTMODE")
        Res.Add("17.00,19.10,N,E,RASTERDPI")
        Res.Add("17.00,18.20,N,E,RASTERPREVIEW")

        Res.Add("18.10,19.10,N,E,REBUILD2DCV")
        Res.Add("18.10,19.10,N,E,REBUILD2DDEGREE")
        Res.Add("18.10,19.10,N,E,REBUILD2DOPTION")
        Res.Add("18.10,19.10,N,E,REBUILDDEGREEU")
        Res.Add("18.10,19.10,N,E,REBUILDDEGREEV")
        Res.Add("18.10,19.10,N,E,REBUILDOPTIONS")
        Res.Add("18.10,19.10,N,E,REBUILDU")
        Res.Add("18.10,19.10,N,E,REBUILDV")
        Res.Add("18.10,19.10,N,E,RECOVERAUTO")

        Res.Add("17.00,19.10,N,E,RECOVERYMODE")
        Res.Add("17.00,19.10,Y,E,REFEDITNAME")
        Res.Add("17.00,19.10,N,B,REGENMODE")
        ' Split breaks only on commas, so the hyphen stays in the name. The dictionary key is
        ' exactly "RE-INIT", and a lookup without the hyphen finds nothing.
        Res.Add("17.00,19.10,N,E,RE-INIT")
        Res.Add("17.00,19.10,N,E,REMEMBERFOLDERS")
        Res.Add("17.00,19.10,Y,E,RENDERPREFSSTATE")
        Res.Add("17.10,19.10,N,E,RENDERUSERLIGHTS")
        Res.Add("17.00,19.10,N,E,REPORTERROR")
        Res.Add("17.00,19.10,N,D,RETAINORIGINALTHUMBNAILBITMAP")


        Res.Add("18.20,19.10,N,E,RIBBONBGLOAD")
        Res.Add("18.10,19.10,N,E,RIBBONCONTEXTSELECT")
        Res.Add("18.10,19.10,N,E,RIBBONCONTEXTSELLIM")
        Res.Add("18.20,19.10,N,E,RIBBONICONRESIZE")
        Res.Add("18.10,19.10,N,E,RIBBONSELECTMODE")
        Res.Add("17.00,19.10,Y,E,ROAMABLEROOTPREFIX")
        Res.Add("18.10,19.10,N,E,ROLLOVEROPACITY")
        Res.Add("17.00,19.10,N,E,RTDISPLAY")

        Res.Add("19.10,19.10,Y,E,SAFEMODE")
        Res.Add("17.10,19.10,N,E,SAVEFIDELITY")
        Res.Add("17.00,19.10,Y,E,SAVEFILE")
        Res.Add("17.00,19.10,N,E,SAVEFILEPATH")
        Res.Add("17.00,19.10,Y,E,SAVENAME")
        Res.Add("17.00,19.10,N,D,SAVEPROXYGRAPHICS")
        Res.Add("17.00,19.10,N,E,SAVETIME")
        ' With MaxVer 18.10, SCREENBOXES is present up to 18.1 and is read-only there. It is
        ' absent on 18.2 and later.
        Res.Add("17.00,18.10,Y,E,SCREENBOXES")
        Res.Add("17.00,19.10,Y,E,SCREENMODE")
        ' MinVer equals MaxVer, so this entry is returned only on a running version equal to 18.10
        ' and is absent on 19.10.
        Res.Add("18.10,18.10,N,E,SCREENMENU") 'Read-only Obsolete version 19.0
        Res.Add("17.00,19.10,Y,E,SCREENSIZE")
        ' SDI stops at 17.20, so from 18.1 onward GetSysVarNames does not contain it.
        Res.Add("17.00,17.20,N,E,SDI")
        Res.Add("17.00,19.10,Y,D,SECTIONMANAGERID")
        Res.Add("19.10,19.10,N,E,SECURELOAD")
        Res.Add("17.00,19.10,N,D,SECURITYPARAMETERS")
        Res.Add("17.10,19.10,N,E,SELECTIONANNODISPLAY")
        Res.Add("17.00,19.10,N,E,SELECTIONAREA")
        Res.Add("17.00,19.10,N,E,SELECTIONAREAOPACITY")
        Res.Add("18.10,19.10,N,E,SELECTIONCYCLING")
        Res.Add("17.00,19.10,N,E,SELECTIONPREVIEW")
        Res.Add("19.10,19.10,N,E,SELECTIONPREVIEWLIMIT")
        Res.Add("18.10,19.10,N,E,SELECTSIMILARMODE")
        Res.Add("17.10,19.10,N,E,SETBYLAYERMODE")
        Res.Add("17.00,19.10,N,B,SHADEDGE")
        Res.Add("17.00,19.10,N,B,SHADEDIF")
        Res.Add("17.00,19.10,N,E,SHADOWPLANELOCATION")
        Res.Add("17.00,19.10,N,E,SHORTCUTMENU")
        Res.Add("18.20,19.10,N,E,SHORTCUTMENUDURATION")
        Res.Add("17.00,19.10,N,E,SHOWHIST")
        Res.Add("17.00,19.10,N,E,SHOWLAYERUSAGE")
        Res.Add("18.20,19.10,N,E,SHOWPAGESETUPFORNEWLAYOUTS")
        Res.Add("17.00,19.10,N,E,SHPNAME") 'Undocumented
        Res.Add("17.00,19.10,N,E,SIGWARN")
        Res.Add("17.00,19.10,N,B,SKETCHINC")
        Res.Add("17.00,19.10,N,B,SKPOLY")
        Res.Add("18.10,19.10,N,E,SKTOLERANCE")
        Res.Add("18.10,19.10,N,E,SMOOTHMESHCONVERT")
        Res.Add("18.10,19.10,N,E,SMOOTHMESHGRID")
        Res.Add("18.10,19.10,N,E,SMOOTHMESHMAXFACE")
        Res.Add("18.10,19.10,N,E,SMOOTHMESHMAXLEV")
        Res.Add("17.00,19.10,N,E,SNAPANG")
        Res.Add("17.00,19.10,N,E,SNAPBASE")
        Res.Add("19.10,19.10,N,E,SNAPGRIDLEGACY")
        Res.Add("17.00,19.10,N,E,SNAPISOPAIR") 'Undocumented
        Res.Add("17.00,19.10,N,E,SNAPMODE")
        Res.Add("17.00,19.10,N,E,SNAPSTYL") 'Obsolete version 13
        Res.Add("17.00,19.10,N,E,SNAPTYPE")
        Res.Add("17.00,19.10,N,E,SNAPUNIT")

        Res.Add("17.00,19.10,N,E,SOLIDCHECK")
        Res.Add("17.00,19.10,N,E,SOLIDHIST")
        Res.Add("17.00,19.10,N,B,SORTENTS")
        Res.Add("18.10,19.10,Y,E,SPLDEGREE")
        Res.Add("17.00,19.10,N,B,SPLFRAME")
        Res.Add("17.00,19.10,N,B,SPLINESEGS")
        Res.Add("17.00,19.10,N,B,SPLINETYPE")
        Res.Add("18.10,19.10,N,E,SPLKNOTS")
        Res.Add("18.10,19.10,N,E,SPLMETHOD")
        Res.Add("18.20,19.10,N,E,SPLPERIODIC")
        Res.Add("17.00,19.10,Y,E,SSFOUND")
        Res.Add("17.00,19.10,N,E,SSLOCATE")
        Res.Add("17.00,19.10,N,E,SSMAUTOOPEN")
        Res.Add("17.00,19.10,N,E,SSMPOLLTIME")
        Res.Add("17.00,19.10,N,E,SSMSHEETSTATUS")
        Res.Add("17.00,19.10,Y,E,SSMSTATE")
        Res.Add("17.00,19.10,N,E,STANDARDSVIOLATION")
        Res.Add("17.00,19.10,N,E,STARTUP")
        Res.Add("17.00,19.10,N,B,STEPSIZE")
        Res.Add("17.00,19.10,N,B,STEPSPERSEC")
        Res.Add("17.00,19.10,N,D,STYLESHEET")
        Res.Add("17.00,19.10,N,D,SUMMARYINFO")
        Res.Add("18.10,19.10,N,E,SUBOBJSELECTIONMODE")
        Res.Add("17.00,19.10,Y,E,SUNPROPERTIESSTATE")
        Res.Add("17.00,19.10,N,E,SUNSTATUS")
        Res.Add("18.10,19.10,N,E,SURFACEASSOCIATIVITY")
        Res.Add("18.10,19.10,N,E,SURFACEASSOCIATIVITYDRAG")
        Res.Add("18.10,19.10,N,E,SURFACEAUTOTRIM")
        Res.Add("18.10,19.10,N,E,SURFACEMODELINGMODE")
        Res.Add("17.00,19.10,N,B,SURFTAB1")
        Res.Add("17.00,19.10,N,B,SURFTAB2")
        Res.Add("17.00,19.10,N,B,SURFTYPE")
        Res.Add("17.00,19.10,N,B,SURFU")
        Res.Add("17.00,19.10,N,B,SURFV")
        Res.Add("17.00,19.10,Y,E,SYSCODEPAGE")

        Res.Add("17.00,19.10,N,E,TABLEINDICATOR")
        Res.Add("17.10,19.10,N,E,TABLETOOLBAR")
        Res.Add("17.00,19.10,N,E,TABMODE")
        Res.Add("17.00,19.10,Y,E,TARGET")

        Res.Add("17.00,19.10,N,E,TBCUSTOMIZE")
        Res.Add("18.20,19.10,N,E,TBSHOWSHORTCUTS")
        ' The TD entries from here to TDUUPDATE are all Y,B, so each appears as read-only in both
        ' dictionaries.
        Res.Add("17.00,19.10,Y,B,TDCREATE")
        Res.Add("17.00,19.10,Y,B,TDINDWG")
        Res.Add("17.00,19.10,Y,B,TDUCREATE")
        Res.Add("17.00,19.10,Y,B,TDUPDATE")
        Res.Add("17.00,19.10,Y,B,TDUSRTIMER")
        Res.Add("17.00,19.10,Y,B,TDUUPDATE")

        Res.Add("17.00,19.10,N,E,TEMPOVERRIDES")
        Res.Add("17.00,19.10,Y,E,TEMPPREFIX")
        Res.Add("17.00,19.10,N,E,TEXTEVAL")
        Res.Add("17.00,19.10,N,E,TEXTFILL")
        Res.Add("19.10,19.10,Y,E,TEXTJUSTIFY")
        Res.Add("17.10,19.10,N,E,TEXTOUTPUTFILEFORMAT")
        Res.Add("17.00,19.10,N,E,TEXTQLTY")
        Res.Add("17.00,19.10,N,B,TEXTSIZE")
        Res.Add("17.00,19.10,N,E,TEXTSTYLE")
        Res.Add("17.00,19.10,N,B,THICKNESS")
        Res.Add("17.00,19.10,N,D,THUMBNAILBITMAP")
        Res.Add("19.10,19.10,N,E,THUMBSAVE")
        Res.Add("18.00,19.10,N,E,THUMBSIZE")
        Res.Add("17.00,19.10,N,B,TILEMODE")
        Res.Add("17.00,19.10,N,D,TILEMODELIGHTSYNCH")
        Res.Add("17.00,19.10,N,E,TIMEZONE")
        Res.Add("17.00,19.10,N,E,TOOLTIPMERGE")
        Res.Add("17.00,19.10,N,E,TOOLTIPS")
        Res.Add("18.20,19.10,N,E,TOOLTIPSIZE")
        Res.Add("18.20,19.10,N,E,TOOLTIPTRANSPARENCY")
        Res.Add("19.10,19.10,N,E,TOUCHMODE")
        Res.Add("17.00,19.10,Y,E,TPSTATE")
        Res.Add("17.00,19.10,N,B,TRACEWID")
        Res.Add("17.00,19.10,N,E,TRACKPATH")
        Res.Add("18.10,19.10,N,E,TRANSPARENCYDISPLAY")
        Res.Add("17.00,19.10,N,E,TRAYICONS")
        Res.Add("17.00,19.10,N,E,TRAYNOTIFY")
        Res.Add("17.00,19.10,N,E,TRAYTIMEOUT")
        Res.Add("17.00,19.10,N,B,TREEDEPTH")
        Res.Add("17.00,19.10,N,E,TREEMAX")
        ' The trailing text has no effect. With range 17.00 to 19.10 and scope E, TRIMMODE is
        ' returned by GetSysVarNames on every supported version.
        Res.Add("17.00,19.10,N,E,TRIMMODE") 'Obsolete version 2013
        Res.Add("19.10,19.10,N,E,TRUSTEDDOMAINS")
        Res.Add("19.10,19.10,N,E,TRUSTEDPATHS")
        Res.Add("17.00,19.10,N,E,TSPACEFAC")
        Res.Add("17.00,19.10,N,E,TSPACETYPE")
        Res.Add("17.00,19.10,N,B,TSTACKALIGN")
        Res.Add("17.00,19.10,N,B,TSTACKSIZE")

        Res.Add("18.20,19.10,N,E,UCS2DDISPLAYSETTING")
        Res.Add("18.20,19.10,N,E,UCS3DPARADISPLAYSETTING")
        Res.Add("18.20,19.10,N,E,UCS3DPERPDISPLAYSETTING")

        Res.Add("17.00,19.10,N,E,UCSAXISANG")
        Res.Add("17.00,19.10,N,B,UCSBASE")
        Res.Add("17.00,19.10,N,E,UCSDETECT")
        Res.Add("17.00,19.10,N,E,UCSFOLLOW")
        Res.Add("17.00,19.10,N,E,UCSICON")
        Res.Add("17.00,19.10,Y,B,UCSNAME")
        Res.Add("17.00,19.10,Y,B,UCSORG")
        Res.Add("17.00,19.10,N,E,UCSORTHO")
        ' Y,D places UCSORTHOGRAPHIC only in the drawing dictionary, while the UCSNAME and UCSORG
        ' entries nearby are B and appear in both.
        Res.Add("17.00,19.10,Y,D,UCSORTHOGRAPHIC") 'Undocumented
        Res.Add("18.20,19.10,N,E,UCSSELECTMODE")
        Res.Add("17.00,19.10,N,E,UCSVIEW")
        Res.Add("17.00,19.10,N,E,UCSVP")
        Res.Add("17.00,19.10,Y,B,UCSXDIR")
        Res.Add("17.00,19.10,Y,B,UCSYDIR")

        Res.Add("17.00,19.10,Y,E,UNDOCTL")
        Res.Add("17.00,19.10,Y,E,UNDOMARKS")
        Res.Add("17.00,19.10,Y,D,UNDORECORDING")
        Res.Add("17.00,19.10,N,B,UNITMODE")
        Res.Add("18.10,19.10,N,E,UOSNAP")
        Res.Add("17.00,19.10,N,E,UPDATETHUMBNAIL")

        Res.Add("17.00,19.10,N,B,USERI1")
        Res.Add("17.00,19.10,N,B,USERI2")
        Res.Add("17.00,19.10,N,B,USERI3")
        Res.Add("17.00,19.10,N,B,USERI4")
        Res.Add("17.00,19.10,N,B,USERI5")
        Res.Add("17.00,19.10,N,B,USERR1")
        Res.Add("17.00,19.10,N,B,USERR2")
        Res.Add("17.00,19.10,N,B,USERR3")
        Res.Add("17.00,19.10,N,B,USERR4")
        Res.Add("17.00,19.10,N,B,USERR5")
        Res.Add("17.00,19.10,N,E,USERS1")
        Res.Add("17.00,19.10,N,E,USERS2")
        Res.Add("17.00,19.10,N,E,USERS3")
        Res.Add("17.00,19.10,N,E,USERS4")
        Res.Add("17.00,19.10,N,E,USERS5")

        ' USRTIMER is a writable D entry, while TDUSRTIMER above is read-only B. They are separate
        ' keys with separate flags.
        Res.Add("17.00,19.10,N,D,USRTIMER")
        Res.Add("17.00,19.10,N,D,VERSIONGUID")

        Res.Add("17.00,19.10,Y,E,VIEWCTR")
        Res.Add("17.00,19.10,Y,E,VIEWDIR")
        Res.Add("17.00,19.10,Y,E,VIEWMODE")
        Res.Add("17.00,19.10,N,D,VIEWPORTSCALEDEFAULT")
        Res.Add("17.00,19.10,Y,E,VIEWSIZE")
        Res.Add("19.10,19.10,Y,E,VIEWSKETCHMODE")
        Res.Add("17.00,19.10,Y,E,VIEWTWIST")
        Res.Add("19.10,19.10,N,E,VIEWUPDATEAUTO")

        Res.Add("17.00,19.10,N,B,VISRETAIN")
        Res.Add("18.20,19.10,N,E,VPCONTROL")
        Res.Add("17.10,19.10,Y,E,VPLAYEROVERRIDES")
        Res.Add("17.10,19.10,N,E,VPLAYEROVERRIDESMODE")
        Res.Add("17.00,19.10,Y,E,VPMAXIMIZEDSTATE")
        Res.Add("18.10,19.10,N,E,VPROTATEASSOC")

        Res.Add("18.10,19.10,N,E,VSEDGELEX")
        Res.Add("18.10,19.10,N,E,VSACURVATUREHIGH")
        Res.Add("18.10,19.10,N,E,VSACURVATURELOW")
        Res.Add("18.10,19.10,N,E,VSACURVATURETYPE")
        Res.Add("18.10,19.10,N,E,VSADRAFTANGLEHIGH")
        Res.Add("18.10,19.10,N,E,VSADRAFTANGLELOW")
        Res.Add("18.10,19.10,N,E,VSAZEBRACOLOR1")
        Res.Add("18.10,19.10,N,E,VSAZEBRACOLOR2")
        Res.Add("18.10,19.10,N,E,VSAZEBRADIRECTION")
        Res.Add("18.10,19.10,N,E,VSAZEBRASIZE")
        Res.Add("18.10,19.10,N,E,VSAZEBRATYPE")

        Res.Add("17.00,19.10,N,E,VSBACKGROUNDS")
        Res.Add("17.00,19.10,N,E,VSEDGECOLOR")
        Res.Add("17.00,19.10,N,E,VSEDGEJITTER")
        Res.Add("17.00,19.10,N,E,VSEDGEOVERHANG")
        Res.Add("17.00,19.10,N,E,VSEDGES")
        Res.Add("17.00,19.10,N,E,VSEDGESMOOTH")
        Res.Add("17.00,19.10,N,E,VSFACECOLORMODE")
        Res.Add("17.10,19.10,N,E,VSFACEHIGHLIGHT")
        Res.Add("17.00,19.10,N,E,VSFACESTYLE")
        Res.Add("17.00,19.10,N,E,VSHALOGAP") 'Undocumented
        Res.Add("17.00,19.10,N,E,VSHIDEPRECISION")
        Res.Add("17.00,19.10,N,E,VSINTERSECTIONCOLOR")
        Res.Add("17.00,19.10,N,E,VSINTERSECTIONEDGES")
        Res.Add("17.00,19.10,N,E,VSINTERSECTIONLTYPE")
        Res.Add("17.00,19.10,N,E,VSLIGHTINGQUALITY")
        Res.Add("17.00,19.10,N,E,VSMATERIALMODE")
        ' VSMAX and VSMIN on the next line are read-only E entries, returned only by
        ' GetSysVarNames.
        Res.Add("17.00,19.10,Y,E,VSMAX")
        Res.Add("17.00,19.10,Y,E,VSMIN")
        Res.Add("17.00,19.10,N,E,VSMONOCOLOR")
        Res.Add("17.00,19.10,N,E,VSOBSCUREDCOLOR")
        Res.Add("17.00,19.10,N,E,VSOBSCUREDEDGES")
        Res.Add("17.00,19.10,N,E,VSOBSCUREDLTYPE")
        Res.Add("18.10,19.10,N,E,VSOCCLUDEDCOLOR")
        Res.Add("18.10,19.10,N,E,VSOCCLUDEDEDGES")
        Res.Add("18.10,19.10,N,E,VSOCCLUDEDLTYPE")
        Res.Add("17.00,19.10,N,E,VSSHADOWS")
        Res.Add("17.00,19.10,N,E,VSSILHEDGES")
        Res.Add("17.00,19.10,Y,E,VSSTATE") 'Undocumented
        Res.Add("17.00,19.10,N,E,VTDURATION")
        Res.Add("17.00,19.10,N,E,VTENABLE")
        Res.Add("17.00,19.10,N,E,VTFPS")
        Res.Add("17.00,19.10,N,E,WHIPARC")
        Res.Add("17.00,19.10,N,E,WHIPTHREAD")
        Res.Add("17.00,19.10,N,E,WINDOWAREACOLOR")
        Res.Add("19.10,19.10,N,E,WIPEOUTFRAME")
        Res.Add("17.00,19.10,N,E,WMFBKGND")
        Res.Add("17.00,19.10,N,E,WMFFOREGND")
        Res.Add("18.20,19.10,N,E,WORKSPACELABEL")
        Res.Add("17.00,19.10,Y,E,WORLDUCS")
        Res.Add("17.00,19.10,N,B,WORLDVIEW")
        Res.Add("17.00,19.10,Y,E,WRITESTAT")

        Res.Add("18.10,19.10,N,E,WSAUTOSAVE")
        Res.Add("17.00,19.10,N,E,WSCURRENT")

        Res.Add("17.00,19.10,N,B,XCLIPFRAME")
        Res.Add("18.10,19.10,N,E,XDWGFADECTL")
        Res.Add("17.00,19.10,N,E,XEDIT") 'Undocumented
        Res.Add("17.00,19.10,N,E,XFADECTL")
        Res.Add("17.00,19.10,N,E,XLOADCTL")
        Res.Add("17.00,19.10,N,E,XLOADPATH")
        ' A read-only D entry. XREFEDITENABLED a few lines down shares the D scope but is
        ' writable.
        Res.Add("17.00,19.10,Y,D,XREFBLOCKID")
        Res.Add("17.00,19.10,N,E,XREFCTL")
        Res.Add("17.00,19.10,N,D,XREFEDITENABLED")
        Res.Add("17.00,19.10,N,E,XREFNOTIFY")
        Res.Add("17.00,19.10,N,E,XREFTYPE")

        Res.Add("17.00,19.10,N,E,ZOOMFACTOR")
        ' This is the last Add. Every Remove that follows searches a list that already holds all
        ' entries.
        Res.Add("17.00,19.10,N,E,ZOOMWHEEL")

        ' Remove deletes the first element equal to the whole string. The version, flag and scope
        ' fields must therefore match the Add line exactly; if they differ, Remove returns False
        ' and the entry stays. These run after every Add, so the entries for these three names
        ' never reach either dictionary.
        Res.Remove("17.10,19.10,N,E,3DCONVERSIONMODE")
        ' List.Remove compares with the default string equality, which is ordinal and
        ' case-sensitive, so the string must match the Add line character for character, including
        ' case.
        Res.Remove("17.00,19.10,N,E,3DDWFPREC")

        ' The Boolean that Remove returns is not checked. Removing an element shifts later ones
        ' down, and nothing here depends on positions, so the shift has no effect.
        Res.Remove("18.10,19.10,N,E,3DOSMODE")

        ' The caller receives the catalogue minus the three removed entries, in Add order.
        Return Res
    End Function

    ''' <summary>
    ''' Flags for one variable, built from one catalogue line by GetValDictionary.
    ''' </summary>
    Public Structure VariableProperties
        ''' <summary>
        ''' True when the variable is stored in the drawing, that is scope D or B.
        ''' </summary>
        Dim DbsRes As Boolean
        ''' <summary>
        ''' True when the variable is held by the application, that is scope E or B. A B variable
        ''' has both this and DbsRes set.
        ''' </summary>
        Dim EdtRes As Boolean
        ''' <summary>
        ''' Lowest running version for which the entry is returned, inclusive.
        ''' </summary>
        Dim MinVer As Single
        ''' <summary>
        ''' Highest running version for which the entry is returned, inclusive.
        ''' </summary>
        Dim MaxVer As Single
        ''' <summary>
        ''' Taken from the third field only. The trailing text comments on individual lines have no
        ''' effect on it.
        ''' </summary>
        Dim RedOnl As Boolean
    End Structure

    ''' <summary>
    ''' Returns the variables that exist in the running version and belong to the scope named by
    ''' TarRes, keyed by name. "D" selects drawing-stored variables (scope D or B) and "E" selects
    ''' application-held ones (scope E or B). Any other TarRes gives an empty dictionary. Keys use
    ''' the default comparer, which is case-sensitive, so lookups must use the uppercase names as
    ''' written in the catalogue.
    ''' </summary>
    Private Function GetValDictionary(TarRes As String) As Dictionary(Of String, VariableProperties)

        ' Holds the fields parsed from the line under test. Only lines that pass both the version
        ' test and the scope test leave a copy of it in Res.
        Dim CurVal As VariableProperties
        ' Single, like MinVer and MaxVer, so both bounds are compared as Single values. On 18.2,
        ' for example, a line "18.10,18.10" fails because 18.2 is above 18.1.
        Dim CurVer As Single

        ' Stays empty when TarRes is neither "D" nor "E", or when no line's range covers CurVer.
        ' Callers then receive an empty dictionary rather than Nothing.
        Dim Res As New Dictionary(Of String, VariableProperties)
        ' Read once before the loop so every entry is tested against the same version.
        CurVer = VersionNum(ActEdt) 'Real number

        ' A new catalogue is built here on every call, with the three Remove calls already
        ' applied, so the removed names are never parsed.
        Dim Lines As List(Of String) = AllVarDetails()

        ' Created once and reused for every line. VariableProperties is a Structure, so Res.Add
        ' stores a copy, and later passes do not alter entries already added. All five fields are
        ' reassigned on each pass, so nothing carries over from the previous line.
        CurVal = New VariableProperties
        ' Lines are visited and added in catalogue order, but Dictionary does not promise that
        ' order when enumerated, so callers should look names up by key.
        For Each item In Lines
            ' Field order is 0 MinVer, 1 MaxVer, 2 read-only flag, 3 scope, 4 name. An index
            ' beyond the fields present throws ArgumentOutOfRangeException, so every line needs
            ' all five.
            Dim spl As List(Of String) = New List(Of String)(item.Split(","c))

            ' Versions are compared as numbers, so "17.10" reads as 17.1. That value is above
            ' 17.00 and below 17.20, and "17.1" would mean the same as "17.10".
            CurVal.MinVer = Single.Parse(spl(0), System.Globalization.CultureInfo.InvariantCulture)
            ' InvariantCulture makes "." the decimal separator whatever the machine's regional
            ' settings, so "19.10" reads as 19.1 even where a comma is the local separator. A
            ' field that is not a number makes Single.Parse throw FormatException and ends the
            ' whole call.
            CurVal.MaxVer = Single.Parse(spl(1), System.Globalization.CultureInfo.InvariantCulture)
            ' Any scope other than "E" counts as stored in the drawing, and any scope other than
            ' "D" counts as held by the application. So "B" sets both flags, and so would an
            ' unrecognised letter.
            CurVal.DbsRes = IIf(spl(3) = "E", False, True)
            ' Trace for "B": "B" = "E" is False, so DbsRes is True, and "B" = "D" is False, so
            ' EdtRes is True. For "D" the second test is True, giving EdtRes False.
            CurVal.EdtRes = IIf(spl(3) = "D", False, True)
            ' Only an exact "Y" marks the variable read-only; "N" or any other text leaves it
            ' writable.
            CurVal.RedOnl = IIf(spl(2) = "Y", True, False)

            ' Both bounds are inclusive and compared as Single. Example: an entry "18.20,19.00"
            ' passes when the running version is 18.2 and fails when it is 19.1, because 19.1 >
            ' 19.0. No entry has a MaxVer above 19.10 or a MinVer below 15.05, so outside that
            ' span both dictionaries come back empty.
            If CurVer >= CurVal.MinVer AndAlso CurVer <= CurVal.MaxVer Then
                ' Scope is checked only for lines that passed the version test, so a name whose
                ' range excludes the running version never reaches Add here. Example on 19.1:
                ' ANGBASE passes the range test, and with TarRes "D" its DbsRes True adds it.
                If TarRes = "D" Then
                    ' Dictionary.Add throws ArgumentException on a repeated key. So within one
                    ' scope, a name may appear only once among the entries whose range covers the
                    ' running version. The same rule applies to the E branch below.
                    If CurVal.DbsRes Then Res.Add(spl(4), CurVal)
                ElseIf TarRes = "E" Then
                    ' For "E", D-only lines such as HANDSEED have EdtRes False and are skipped,
                    ' while E and B lines like CLAYER and ANGBASE are added.
                    If CurVal.EdtRes Then Res.Add(spl(4), CurVal)
                End If
            End If
        Next

        ' Each value in the returned dictionary is an independent copy of the structure, so
        ' changing one entry does not affect any other entry or any other call's dictionary.
        Return Res
    End Function

    ''' <summary>
    ''' Drawing-stored variables (scope D or B) for the running version. Each call rebuilds both the
    ''' catalogue and the dictionary.
    ''' </summary>
    Public Function GetDbsVarNames() As Dictionary(Of String, VariableProperties)
        ' Example on 18.2: ANGBASE (B) and ALLOWEXTENDEDNAMES (D) are keys here, and CLAYER (E) is
        ' not.
        Return GetValDictionary("D")
    End Function

    ''' <summary>
    ''' Application-held variables (scope E or B) for the running version. Each call rebuilds both
    ''' the catalogue and the dictionary.
    ''' </summary>
    Public Function GetSysVarNames() As Dictionary(Of String, VariableProperties)
        ' Example on 18.2: ANGBASE (B) and CLAYER (E) are keys here, and ALLOWEXTENDEDNAMES (D) is
        ' not.
        Return GetValDictionary("E")
    End Function

End Module
