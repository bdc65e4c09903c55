Option Explicit On 
Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports Microsoft.VisualBasic.FileIO.FileSystem
Partial Module Module1
    'Model specific values
    Public Model As String 'Cropping system model (e.g. DSSAT v4)'
    'Some file sections that are written sometimes based on value of Model

    Public Simstringwrite As String
    ''' <summary>
    ''' Every member of this module exists once for the whole program, so a value set by one form
    ''' stays visible to all others until it is overwritten.
    ''' </summary>
    Public Ecoused As String
    Public SimCtrMessage As String
    Public ErrorModel As String
    Public Ecooptedit As String

    Public Culfilemissing As String
    Public Batchfilemissing As String
    Public Culfilenumbad As String


    Public Culfileculmissing As Object
    Public Ecofileecomissing As Object
    Public Ecofilemissing As Object
    Public Ecofileproblem As Object

    ''' <summary>
    ''' The fields declared As Object hold Nothing until assigned, and since Option Strict is not
    ''' turned on, arithmetic and comparisons on them are resolved at run time.
    ''' </summary>
    Public Counter As Object
    Public Datanumx As Object

    Public Lstart As Object
    Public Gcchangeminpc As Object

    'Thought message head
    Public Head As String

    'Chosen method of genetic calculation
    Public Calibraterun As String

    'File commands
    Public Checkrun As String
    Public Reinitrun As String

    Public Filelen As Object
    Public Linepos As Object
    Public Editopened As String
    Public Endname As Object
    Public Errorposition As String

    Public Rulesfound As String
    Public Exparraynum As Object
    Public Exparraynummin As Object


    Public Simulate As String

    Public Simmissingsome As String
    Public Datamissingsome As String
    Public Msgline As String
    Public Simmissing As String
    Public MsgBxControl As String
    Public MxminControl As String

    'Outcomes of log entries
    Public LogWrite As String
    Public Initwrite As String
    'Output error choices
    Public RulerControls As String
    Public RulecControls As String

    Public RulerControl As Object
    Public RulecControl As Object
    'Expchoice is the choice number between problems for abv choices
    Public Expchoice As Object
    Public Evalprint As Object
    Public Evalproblem As Object
    'Message lines
    Public Line As String

    'Line of the batch file being read
    Public Batchline As String
    'File name


    Public Abtfile As String
    'Base species file to use; general purpose file for base species comparisons
    'Name at beginning of Dataline run
    Public Namecheck As String
    Public Edit As String

    'Express response
    Public Response As Object
    'eco correct form in ecotypes file
    Public Ecoedit As String

    Public Dataloc As String

    Public Culmissing As String

    Public Culnameold As String
    Public Culnametmp As String
    Public Culnamewrk As String
    Public Ecomissing As String


    Public Lenx As Object
    Public Ecorun As Object

    'Director Text and location
    Public Expnum As Object
    Public Expnumstr As String
    Public Trtnumstr As String
    Public Exptrtnumstr As String


    Public Ecohead As String

    Public Appdir As String
    Public Atline As String
    Public Atlineold As String
    Public Atlineeco As String
    Public Atlineecoold As String
    Public Batchloc As String
    Public Cfg As String
    Public Configdir As String
    Public Cfile As String
    Public Cmodule As String
    Public Crop As String
    Public Cdedirfile As String
    Public Cdedetfile As String
    Public Ctr As String
    Public Ctrdirfile As String

    'Cultivar name and code
    Public Cul As String
    'Old cultivar name
    Public Culold As String

    Public Culcode As String
    Public Culcodetmp As String
    Public Culcodeold As String
    Public Gcoeffstrini_plustext As String

    Public Culline As String
    Public Cultivar As String

    'Starting position of the coefficient values following the coordinate names
    Public Datapos As Object

    Public Detailhead As String
    'eco codes
    Public Eco As String
    Public Ecoold As String
    Public Econame As String
    Public Econameold As String
    Public Econametmp As String
    Public Ecocodeold As String
    Public Ecocodetmp As String
    Public Ecocoeffinit As String
    Public Econum As Object
    Public Ecofile As String
    Public Ecofileold As String
    Public Ecofiletmp As String
    Public Ecofileb As String
    Public Ecofilec As String

    Public Ecotype As String
    'Best ecotype choice
    Public Ecobest As Object
    Public Ecorunbest As Object

    Public Ecostr As String
    'Option file name
    Public Ecfile As String
    Public Efile As String


    Public Emax As Object

    Public Enumstr As String

    Public Eval As String
    Public Eabssum As Object
    Public Evalsum As Object
    Public Esquaredsum As Object
    Public Evalnum As Object
    Public Evalnummin As Object
    Public Evalerror As String
    Public File1short As String


    Public Gcdir As String
    Public Gcddir As String
    Public Gcfile As String
    Public Gcfiletype As String
    Public Gcstartadd As Object
    'Starting line for genfile changes in gc calc
    'Gcoeffstrini is used only once just before the first calculation of gc change amount
    'it is then equated to Gcoeffstr for the rest of the loop
    'This string is changed to a new coeff=value below
    'it needs a following character to know where to stop to pick up the coefficient
    'currently it is a tab. "," may be better.
    Public Gcoeffstrini As String
    Public Gcoeffstr As String
    Public Gcoeffstrnorerun As String
    Public Gcmaxstr As String
    Public Gcminstr As String
    Public Gcnumstr As String
    Public Gcnumgenfile As Object
    Public Gcsimctr As String
    Public Gcrules As String
    Public Gcrulesb As String
    Public Gcstart As Object
    Public Gcrunstr As String

    Public GENCALC2TMP As String
    Public GENCALC2RCM As String
    Public GENCALC2RSU As String
    Public GENCALC2REX As String
    Public GENCALC2RMN As String
    Public GENCALC2RSR As String
    Public GENCALC2RDE As String
    Public Genfileb As String
    Public Genfile As String
    Public Genfileold As String
    Public Genfiletmp As String
    Public Genlogfile As String
    Public Graph As String
    Public Graphcfgev As String
    Public Ieditor As String
    Public Ieditormessage As String
    Public Loopnumnorerun As Object
    'Number of done runs (includes both accepted and rejected runs)
    Public Loopnumnorerundone As Object

    'Total number of done runs
    Public Loopnumnorerundonetot As Object

    Public Loopnumtotsum As Object
    Public Meas As String
    Public Measuredsum As Object
    Public Olddir As String
    Public Optionsremake As String
    Public Rulenum As Object
    Public Rulenump As Object
    Public Rulenuminit As Object
    Public Ruledonetotal As Object
    Public Rsrhead As String
    Public Run As Object
    Public Sim As String
    'start string
    Public Starline As String
    Public Setdone As String
    Public Sfile As String
    Public Simulator As String
    Public Spfile As String
    Public Targetabv As String
    Public Xfilenumtot As Object
    Public Xfilenum As Object
    Public Targetnum As Object
    ''' <summary>
    ''' A Boolean field starts as False, unlike the String and Object fields, which start as
    ''' Nothing.
    ''' </summary>
    Public blCancel As Boolean
    Public Gcoeffstrbest As String
    Public Ecocoeffbest As String

    Public Errorendcheck As Object

    Public Examplenum As Object

    'Indicator of target exp number for which rules are there.
    'the example choice depends upon the target type
    '1=exp 2=exp and trt
    Public Examplechoice As Object
    Public Linecul99 As Object
    Public Linecount As Object

    Public Culhead As String


    Public MsgBoxText As String


    'Ruleset names that are repeated in genrun file
    'Initialized as it can loop after the RunningGC2 routine has been left for
    'another tool in the genrunfile
    Public Ruleabrevnorerun As String

    Public Gcstepnorerun As Object
    Public Gcstepfactor As Object
    Public rules As String
    Public Numstring As String
    Public Colnum As Object
    Public Cdeflag As String
    Public Cdaflag As String
    Public ProblemExpMeas As String
    Public ProblemAbvMeas As String
    Public ProblemExpSim As String
    Public Target As String
    Public ProblemAbvSim As String
    Public Runcancelled As String
    Public Controlfile As String

    'Number of entries into the data array.
    'Starts with 1 and is increased by one for each example
    'until completed (a new calibration process is started while the old one
    'is running.
    Public Entrynum As Integer

    'number of checks
    Public Checkentrynum As Integer

    'Start of coefficient parameters
    Public Coeffstartpos As Object

    'MxMinPresent indicates if maximum minimum data is available
    'if so, the excel file is written to
    Public MxMinPresent As Object

    ''' <summary>
    ''' The bounds are upper indexes, so this holds 3 rows (0 to 2) of 1000 entries (0 to 999), and
    ''' every element starts as Nothing.
    ''' </summary>
    Public Erms(2, 999) As Object

    ''' <summary>
    ''' Valid indexes run from 0 to 999, and any index above 999 throws an IndexOutOfRangeException.
    ''' </summary>
    Public Exparray(999) As String
    ''' <summary>
    ''' This has the same bound of 999 as Exparray and Tchoice, so an index that fits one fits the
    ''' others.
    ''' </summary>
    Public Exp(999) As String
    ''' <summary>
    ''' The bound 2 gives three slots, indexes 0 to 2.
    ''' </summary>
    Public Echoice(2) As String
    ''' <summary>
    ''' This has the same bound of 20 as Errorabseco, Rulesarray and Examplecul, so an index that
    ''' fits one fits all four.
    ''' </summary>
    Public Ecocoeff(20) As String
    Public Errorabseco(20) As Object
    ''' <summary>
    ''' The bound 7 gives eight slots, indexes 0 to 7.
    ''' </summary>
    Public File(7) As String
    ''' <summary>
    ''' Gcoeffabv and Gcoeffabvnum share the bound 30, so an index that fits one fits the other;
    ''' changing only one breaks that.
    ''' </summary>
    Public Gcoeffabv(30) As String
    Public Gcoeffabvnum(30) As Object
    ''' <summary>
    ''' Loopnum, Ruleabrev and Gcstep all have the upper bound 12, which gives 13 slots each;
    ''' changing only one breaks that match.
    ''' </summary>
    Public Loopnum(12) As Object
    Public Rulesarray(20) As String
    Public Tchoice(999) As String
    Public Examplecul(20) As String
    Public Ruleabrev(12) As String
    Public Gcstep(12) As Object
End Module
