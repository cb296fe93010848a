' Holds the program's shared state as public module members, so every form and routine reads and
' writes the same sample buffers, settings, calibration values, athlete records and computed trial
' results without passing them as arguments. There are two sets of fixed-size sample arrays with
' the same layout: one for the current trial and a comp-prefixed set for a comparison trial. It
' also declares two native sound functions from winmm.dll and one MccDaq board object for common
' use. A value set by one routine stays until another overwrites it, so the callers decide the
' order in which values are reset and filled. Option Strict Off is what allows the late-bound
' calls made on the Object-typed Excel handles below.
Option Strict Off
Option Explicit On

Imports System.Math

Imports System.IO
Imports System.IO.Ports
Imports System.Globalization

Imports Microsoft.Win32
Imports MccDaq

''' <summary>
''' Module members are implicitly shared and visible across the whole project without qualification.
''' A name such as force therefore means this array in any file, unless a local of the same name
''' hides it.
''' </summary>
Module BMSDeclares

    Public autopaused As Boolean = False
    Public loading As Boolean = True
    Public BMSclosing As Boolean = False

    ''' <summary>
    ''' This is an upper bound, not a count: each array declared with (samplemax) has indices 0 to
    ''' 64000, which is 64001 elements.
    ''' </summary>
    Public Const samplemax As Long = 64000
    ''' <summary>
    ''' These eighteen Single arrays are sized identically, so one index reaches the same sample
    ''' position in each. At 4 bytes per element, each array takes 256,004 bytes, about 4.6 MB for
    ''' the whole set, and they stay allocated for the life of the program.
    ''' </summary>
    Public timepoint(samplemax) As Single
    Public force(samplemax) As Single
    Public displacement(samplemax) As Single
    Public forceraw(samplemax) As Single
    Public force1raw(samplemax) As Single
    Public force2raw(samplemax) As Single
    Public force3raw(samplemax) As Single
    Public force4raw(samplemax) As Single
    Public force1(samplemax) As Single
    Public force2(samplemax) As Single
    Public force3(samplemax) As Single
    Public force4(samplemax) As Single
    Public forceleft(samplemax) As Single
    Public forceright(samplemax) As Single
    Public displacementraw(samplemax) As Single
    Public velocity(samplemax) As Single
    Public acceleration(samplemax) As Single
    Public power(samplemax) As Single

    ''' <summary>
    ''' This set mirrors the eighteen arrays above with the same bounds, so a comparison trial can
    ''' be held without overwriting the current trial's samples. Together the two sets take about
    ''' 9.2 MB.
    ''' </summary>
    Public comptimepoint(samplemax) As Single
    Public compforce(samplemax) As Single
    Public compdisplacement(samplemax) As Single
    Public compforceraw(samplemax) As Single
    Public compforce1raw(samplemax) As Single
    Public compforce2raw(samplemax) As Single
    Public compforce3raw(samplemax) As Single
    Public compforce4raw(samplemax) As Single
    Public compforce1(samplemax) As Single
    Public compforce2(samplemax) As Single
    Public compforce3(samplemax) As Single
    Public compforce4(samplemax) As Single
    Public compforceleft(samplemax) As Single
    Public compforceright(samplemax) As Single
    Public compdisplacementraw(samplemax) As Single
    Public compvelocity(samplemax) As Single
    Public compacceleration(samplemax) As Single
    Public comppower(samplemax) As Single

    ''' <summary>
    ''' This is the ANSI entry point of the Media Control Interface, so the command string is
    ''' marshalled as ANSI. Any reply is written into lpstrReturnString, which must already be a
    ''' string of at least uReturnLength characters. A return of zero means success.
    ''' </summary>
    Public Declare Function mciSendString Lib "winmm.dll" Alias "mciSendStringA" (ByVal lpstrCommand As String, ByVal lpstrReturnString As String, ByVal uReturnLength As Integer, ByVal hwndCallback As IntPtr) As Integer

    'To  play sound routine to play sound when key is pressed
    Public Declare Function sndPlaySound Lib "winmm.dll" Alias "sndPlaySoundA" (ByVal lpszSoundName As String, ByVal uFlags As Integer) As Integer
    '-----------------------------------------------------------------------------------
    Public showfeedback As Boolean
    Public showbrakecontrol As Boolean
    Public oversoundfile As String
    Public undersoundfile As String
    Public BrakePercentage As Single
    Public BrakeContinuously As Boolean
    Public BrakeBelowZero As Boolean
    Public BrakeAboveZero As Boolean


    Public trialcount As Integer
    Public zoomstart As Integer
    Public zoomend As Integer
    Public zoomed As Boolean
    Public compsamplerate As Integer
    ''' <summary>
    ''' A sample count here can be at most 64001, because the arrays it indexes end at samplemax.
    ''' </summary>
    Public compsamplecount As Integer
    Public lastcount As Integer
    Public recordforce As Boolean
    Public comprecordforce As Boolean
    Public demosamplecount As Long
    Public targetsampletime As Single
    Public elapsedtime As Single
    Public Comparison As Boolean
    Public comparisonoffset As Integer

    Public graphepoch As Single = 5
    ''' <summary>
    ''' These start as sentinels on the wrong side of any expected reading, so the first real value
    ''' replaces them. A running maximum that starts at -999 is replaced by the first reading above
    ''' it, and a running minimum that starts at 999 by the first reading below it. For example,
    ''' readings of 12 then 30 leave a maximum of 30 and a minimum of 12.
    ''' </summary>
    Public secfmax As Single = -999
    Public secfmin As Single = 999

    Public BMSVersion As String = "2024.3"
    ''' <summary>
    ''' The date is parsed with an explicit day/month/year pattern and the invariant culture, so the
    ''' result does not depend on the machine's regional date settings. A string that did not match
    ''' the pattern would make initialisation of this module fail.
    ''' </summary>
    Public builddate As Date = Date.ParseExact("26/01/2024", "dd/MM/yyyy", CultureInfo.InvariantCulture)

    Public platelength As Single
    Public platewidth As Single
    Public forcethreshold As Single
    Public intertrialdelay As Single
    Public countindelay As Integer
    Public countdown As Single

    Public forcecalfactor As Single
    Public holdforcecalfactor As Single
    Public dispcalfactor As Single
    Public holddispcalfactor As Single
    Public ADDisp1 As Single
    Public ADDisp2 As Single


    Public forcemax As Single ' used to determine peaks when reading AD values
    Public forcemin As Single
    Public displacementmax As Single
    Public displacementmin As Single
    Public timeofpeakforce As Single
    Public startoftrial As Single
    Public endoftrial As Single
    Public trialcommenced As Boolean
    Public readytostart As Boolean
    Public startingforce As Single
    Public forceoffset As Single
    Public displacementoffset As Single
    Public forceoffset1 As Single
    Public forceoffset2 As Single
    Public forceoffset3 As Single
    Public forceoffset4 As Single
    Public loadcell1 As Single 'Copy of forceoffset to display loadcell offsets in and enable adjustments
    Public loadcell2 As Single
    Public loadcell3 As Single
    Public loadcell4 As Single
    Public ADVForce1 As Single
    Public ADVForce2 As Single
    Public forceconv As Single

    Public forcefiltercutoff As Single
    Public dispfiltercutoff As Single
    Public velocityfiltercutoff As Single
    Public accelfiltercutoff As Single

    Public demo As Boolean
    Public licenseinfo As String
    Public validlicense As Boolean
    Public licensedate As Date
    Public licenseexpire As Date
    Public licenseename As String
    Public licensenum As String
    Public daystoexpiry As Integer
    Public configfile As String
    Public Const metric As Integer = 1
    Public Const english As Integer = 2
    Public language As String = "English"

    Public graphtimebased As Boolean = True
    Public graphvelocitybased As Boolean = False

    Public AppDataFolder As String
    Public SquadFolder As String
    Public MediaFolder As String
    Public ProgramFolder As String
    Public datafolder As String
    Public lastdatafile As String
    Public filename As String
    Public helpfolder As String
    Public programfile As String
    Public programdescription As String
    Public programrunning As Boolean
    Public programstages As Integer
    Public messagestart As Long
    Public demofile As String

    Public forceunits As String
    Public distanceunits As String
    Public speedunits As String

    ''' <summary>
    ''' This holds one of the mode constants that follow. Because datacollect is 0, which is also
    ''' the default of an unassigned Integer, calmode starts out equal to datacollect.
    ''' </summary>
    Public calmode As Integer
    Public Const datacollect As Integer = 0
    Public Const zerodisp As Integer = 1
    Public Const zerovforce As Integer = 2
    Public Const level As Integer = 3
    Public Const calvforce1 As Integer = 5
    Public Const calvforce2 As Integer = 6
    Public Const caldisp1 As Integer = 7
    Public Const caldisp2 As Integer = 8
    Public timedstart As Boolean

    Public COPmlMax As Single
    Public COPmlMin As Single
    Public COPapMax As Single
    Public COPapmin As Single

    Public exceloutput As Boolean
    ''' <summary>
    ''' Because this is typed As Object, every member call on it is late-bound, which compiles only
    ''' while Option Strict is Off. No Excel type is referenced at compile time.
    ''' </summary>
    Public excelobj As Object  'to handle automated excel import
    Public excelrow As Integer
    Public excelversion As String
    Public xlSquad As Object ' Dynamic so Excel need not be installed just used if it is
    Public xlSquadWbook As Object
    Public xlSquadSheet As Object
    ''' <summary>
    ''' This is a value type, so reading Athlete(i) into a variable copies all six fields, and any
    ''' change must be written back to the array element to last. New elements start with Nothing
    ''' strings and zero mass and height.
    ''' </summary>
    Public Structure AthleteInfo
        Public PlayerID As String
        Public Firstname As String
        Public Surname As String
        Public Bodymass As Single
        Public BodyHeight As Single
        Public PictureFile As String
    End Structure
    Public SquadFileName As String
    Public SquadLoaded As Boolean = False
    Public NumAthletes As Integer
    ''' <summary>
    ''' Both arrays have indices 0 to 3000, so each holds 3001 records, all allocated up front.
    ''' Because the bounds match, a record can be copied between the two at the same index.
    ''' </summary>
    Public Athlete(3000) As AthleteInfo
    Public CompAthlete(3000) As AthleteInfo
    Public CurrentAthlete As Integer
    Public TimeStamp As String
    Public SubjectID As String
    Public SubjectFirstName As String
    Public SubjectLastName As String
    Public SubjectImageFile As String
    Public SubjectBodyMass As Single
    Public SubjectBodyHeight As Single

    Public CompTimeStamp As String
    Public CompSubjectID As String
    Public CompSubjectFirstName As String
    Public CompSubjectLastName As String
    Public CompSubjectBodyMass As Single
    Public CompSubjectBodyHeight As Single

    Public weight As Single
    Public compweight As Single
    Public testnew As Boolean
    Public newtrial As Boolean
    Public selecttrial As Boolean
    Public startconcentric As Single
    Public starteccentric As Single
    Public takeoff As Single
    Public landing As Single

    Public RFDepoch As Single

    ''' <summary>
    ''' These are Long, while phasestart and phaseend below are Integer. Whichever is used as an
    ''' index into the sample arrays must stay within 0 to samplemax.
    ''' </summary>
    Public constart As Long
    Public conend As Long
    ''' <summary>
    ''' Indices run from 0 to 500, so at most 501 names fit. An index past 500 raises
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public datafiles(500) As String

    Public filestoanalyse As Integer
    Public DataDirectory As String
    Public savedfilecount As Integer
    ''' <summary>
    ''' Indices run from 0 to 1000, so 1001 names fit. Writing past 1000 raises
    ''' IndexOutOfRangeException rather than growing the array.
    ''' </summary>
    Public SavedDataFiles(1000) As String
    Public fileindex As Integer
    Public datasaved As Boolean
    Public collectingdata As Boolean
    Public maxreps As Integer
    Public reps As Integer
    Public setdelay As Single
    Public adjuststarteccentric As Boolean = False
    Public adjuststartconcentric As Boolean = False
    Public adjusttakeoff As Boolean = False
    Public adjustlanding As Boolean = False
    Public adjusttimeofpeakforce As Boolean = False
    Public zeroingfromtrainer As Boolean
    Public targetscore As Single
    Public feedbackvariable As String
    Public audiotrue As Boolean

    Public datafilelistloaded As Boolean = False

    Public flightphase As Boolean = True

    ''' <summary>
    ''' These eleven arrays share the bounds 0 to 100, so a single index links an entry in
    ''' coachfileindex to the values stored at that position in the other ten.
    ''' </summary>
    Public coachfileindex(100) As Integer
    Public MaxHt(100) As Single
    Public MinHt(100) As Single
    Public ConTm(100) As Single
    Public MaxV(100) As Single
    Public MinV(100) As Single
    Public PkPower(100) As Single
    Public PkForce(100) As Single
    Public FltCon(100) As Single
    Public MnPow(100) As Single
    Public WorkDone(100) As Single

    Public VelocitySampleTime As Single
    Public TimeToRelease As Single
    Public prevHt As Single
    Public currHt As Single
    Public currTm As Single
    Public VelInitHt As Single
    Public BotTm As Single
    Public TopTm As Single
    Public ReleaseTm As Single
    Public TouchDownTm As Single
    Public VelInitTm As Single
    Public prevTm As Single

    Public TrainSampleCount As Long

    'Power Tube variables
    Public repthreshold As Single = -0.05
    Public velthreshold As Single = 0.1
    ''' <summary>
    ''' These are fixed integer codes kept with the Power Tube settings. Their meaning is not
    ''' defined in this module, so change them only together with the code that sends or compares
    ''' them.
    ''' </summary>
    Public Const XPadfreq As Integer = 204
    Public Const XPadcontrol As Integer = 205
    Public Const XPinitialise As Integer = 201
    Public Const XPBuzzer As Integer = 198
    Public XPSerialNum As String
    Public XPVersion As String
    Public XPSystemInfo As String
    Public XPresult As String
    Public serialbuffer As String
    Public prevsamplecount As Long
    Public actualsamplerate As Single

    Public starttime As Long
    Public endtime As Long
    Public serialst As Long

    Public XPV7Interface As Boolean
    Public XPV7SerialNumber As String
    Public XPV7MaxSampleRate As Integer
    Public XPV6PlusInterface As Boolean
    Public XPV6PlusCollectForce As Boolean
    Public XPV6PlusCollectDisplacement As Boolean
    Public XPV6MaxSampleRate As Integer
    Public MCCInterface As Boolean
    Public USBPortOpen As Boolean


    'Analogue Input Header File

    Public Daqboard As New MccBoard()
    Public AIMhandle As IntPtr = 1
    Public AInScanRange As Range
    Public AINumPoints As Integer
    ''' <summary>
    ''' MccDaq methods report their status through ErrorInfo objects, and this field is one shared
    ''' place to keep the latest one.
    ''' </summary>
    Public ulstat As ErrorInfo
    Public MCCStatus As Boolean


    'MCC Board Config
    Public MidScanPoint As Integer = 0

    'Analog Output declarations
    Public ADData() As Double
    ''' <summary>
    ''' ADData above is declared without bounds, so it is Nothing until a ReDim or an assignment
    ''' sizes it. The index and count fields here are plain Integers that start at zero.
    ''' </summary>
    Public MCCCurIndex As Integer
    Public MCCLastIndex As Integer
    Public MCCCurCount As Integer
    Public AIStatus As Int16
    Public ChannelCount As Integer
    Public FirstPoint As Integer
    Public MCCBoardName As String
    Public MCCBoardID As String

    ''' <summary>
    ''' This starts as "Upper" rather than Nothing, so it holds a defined string before anything
    ''' assigns it.
    ''' </summary>
    Public LastPass As String = "Upper"

    Public RPD As Single
    Public land As Single
    ''' <summary>
    ''' Any routine that does not declare its own local count shares this module-wide one. A local
    ''' of the same name hides it inside that routine only.
    ''' </summary>
    Public count As Integer
    Public tmpk As Integer
    Public powercount As Integer
    Public forcecount As Integer
    ''' <summary>
    ''' These scalar results start at zero and keep their last value until they are assigned again.
    ''' A trial that skips one of these calculations therefore leaves the previous figure in place.
    ''' </summary>
    Public peakforce As Single
    Public peakforceleft As Single
    Public peakforceright As Single
    Public minforceleft As Single
    Public minforceright As Single
    Public impulse As Single
    Public eccimpulse As Single
    Public conimpulse As Single
    Public eccimpulseleft As Single
    Public eccimpulseright As Single
    Public conimpulseleft As Single
    Public conimpulseright As Single
    Public forcetransleft As Single
    Public forcetransright As Single
    Public impact As Single
    Public peakveltm As Single
    Public peakvel As Single
    Public minvel As Single
    Public minveltm As Single
    Public flighttime As Single
    Public concentrictime As Single
    Public eccentrictime As Single
    Public EccPlusConTime As Single
    Public jumpheight As Single
    Public mindis As Single
    Public maxdis As Single
    Public meanpow As Single
    Public peakpow As Single
    Public meanforce As Single
    Public meanconcentricforce As Single
    Public meaneccentricforce As Single
    Public rfdtemp As Single
    Public rfd As Single
    Public tmtopkfc As Single
    Public fltconratio As Single
    Public tmtopkpow As Single
    Public timeofpeakpower As Single
    Public impulse200 As Single
    Public impulse100 As Single
    Public impulse250 As Single
    Public impulse300 As Single
    Public velocityatpeakpower As Single
    Public forceatpeakpower As Single
    Public poweratpeakforce As Single
    Public velocityatpeakforce As Single
    Public rfd150 As Single
    Public rfd30 As Single
    Public rfd90 As Single
    Public rfd200 As Single
    Public rfd250 As Single
    Public avgeccRFD As Single
    Public avgconRFD As Single
    ''' <summary>
    ''' These are Integers, so they can be used directly as indices into the sample arrays, whose
    ''' valid range is 0 to samplemax.
    ''' </summary>
    Public phasestart As Integer
    Public phaseend As Integer
    Public sumforce As Single
    Public avgforce As Single
    Public sdforce As Single
    Public sumdev As Single
    Public force100 As Single
    Public force200 As Single
    Public percforce100 As Single
    Public percforce200 As Single
    Public unloadforce As Single
    Public unloadforcetm As Single
    Public unloadtm As Single
    Public unloadrfd As Single
    Public yieldtm As Single
    Public yieldrfd As Single
    Public braketm As Single
    Public brakerfd As Single

End Module
