''' <summary>
''' What the options conversion (Form1.ImportTheFile) reads: the folder of pnw.ini, and the list of
''' options taken over from a version 6 options file.
''' </summary>
Module Module1
    ''' <summary>The program's data folder, where pnw.ini is, ending in a separator.</summary>
    Friend path1 As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\SylaVia\polesnwires\"

    ''' <summary>
    ''' One entry per option: "target section,target key,p|o,source section,source key", where p
    ''' reads the source section from the part of the version 6 file that came from polesnwires.ini
    ''' (section polesnwires_*) and o from the part that came from options.ini (options_*). The
    ''' options kept their section and key names in pnw.ini.
    ''' </summary>
    Friend TheList As List(Of String) = MakeList()

    Private Function MakeList() As List(Of String)
        Dim keys As New List(Of String) From {
            "misc,metric", "misc,defcond", "misc,defworkingset", "misc,printoptions", "misc,logtipload",
            "sagten,stdtemp", "sagten,blowtemp", "sagten,nowindtemp", "sagten,wind1temp", "sagten,wind2temp",
            "sagten,defspan", "sagten,deftension", "sagten,tensiontype", "sagten,percblplaces", "sagten,warning1",
            "sagten,warn-bund", "sagten,windunits", "sagten,redtens", "sagten,redside",
            "sagten,icelabel1", "sagten,icelabel2", "sagten,icelabel3", "sagten,icelabel4",
            "windloads,cond_blow", "windloads,cond_wind1", "windloads,cond_wind2",
            "tiploads,step", "tiploads,numconds", "tiploads,pointflex", "tiploads,polewindpt", "tiploads,poletopfactor",
            "tiploads,terrainfactor", "tiploads,staysrf", "tiploads,srf", "tiploads,srftype",
            "poles,defaultpolelen", "poles,defpolediam", "poles,sinka", "poles,sinkb",
            "profiler,clear1", "profiler,clear2", "profiler,defclear", "profiler,defintercctclear", "profiler,defcctspacing",
            "profiler,defbelowtip", "profiler,uplifttemp", "profiler,upliftthreshhold", "profiler,xscale", "profiler,yscale",
            "profiler,vertscaling", "profiler,poletextht", "profiler,background"}
        For n = 1 To 7
            For Each k In {"name", "selected", "temp", "ice", "windcond", "windplant", "windpole", "ftfactor", "wnfactor", "gsfactor", "gcfactor", "srf", "strengthclass"}
                keys.Add("loading" & n & "," & k)
            Next
        Next
        Return keys.Select(Function(k) k & ",p," & k).ToList
    End Function
End Module
