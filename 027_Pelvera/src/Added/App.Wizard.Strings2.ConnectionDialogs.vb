' App.Wizard.Strings2 members that the connection dialogs (Dialogs/SharePointConnectForm, PermissionsForm,
' FileBrowserForm) call: each returns its own name as a placeholder (see App.Wizard.Strings2.vb); dek, which the
' browser's designer makes a Guid of, the empty Guid.
Namespace App.Wizard
    Partial Friend NotInheritable Class Strings2

        Public Shared Function [ckz]() As String
            Return NameOf([ckz])
        End Function
        Public Shared Function [cni]() As String
            Return NameOf([cni])
        End Function
        Public Shared Function [cph]() As String
            Return NameOf([cph])
        End Function
        Public Shared Function [cpn]() As String
            Return NameOf([cpn])
        End Function
        Public Shared Function [cpo]() As String
            Return NameOf([cpo])
        End Function
        Public Shared Function [cpp]() As String
            Return NameOf([cpp])
        End Function
        Public Shared Function [cpq]() As String
            Return NameOf([cpq])
        End Function
        Public Shared Function [cpt]() As String
            Return NameOf([cpt])
        End Function
        Public Shared Function [crl]() As String
            Return NameOf([crl])
        End Function
        Public Shared Function [cro]() As String
            Return NameOf([cro])
        End Function
        Public Shared Function [crq]() As String
            Return NameOf([crq])
        End Function
        Public Shared Function [csl]() As String
            Return NameOf([csl])
        End Function
        Public Shared Function [csm]() As String
            Return NameOf([csm])
        End Function
        Public Shared Function [csn]() As String
            Return NameOf([csn])
        End Function
        Public Shared Function [cso]() As String
            Return NameOf([cso])
        End Function
        Public Shared Function [csq]() As String
            Return NameOf([csq])
        End Function
        Public Shared Function [csr]() As String
            Return NameOf([csr])
        End Function
        Public Shared Function [cth]() As String
            Return NameOf([cth])
        End Function
        Public Shared Function [ctj]() As String
            Return NameOf([ctj])
        End Function
        Public Shared Function [cts]() As String
            Return NameOf([cts])
        End Function
        Public Shared Function [cus]() As String
            Return NameOf([cus])
        End Function
        Public Shared Function [cvb]() As String
            Return NameOf([cvb])
        End Function
        Public Shared Function [cwa]() As String
            Return NameOf([cwa])
        End Function
        Public Shared Function [cxh]() As String
            Return NameOf([cxh])
        End Function
        Public Shared Function [cxl]() As String
            Return NameOf([cxl])
        End Function
        Public Shared Function [cxn]() As String
            Return NameOf([cxn])
        End Function
        Public Shared Function [cxp]() As String
            Return NameOf([cxp])
        End Function
        Public Shared Function [cxx]() As String
            Return NameOf([cxx])
        End Function
        Public Shared Function [cxy]() As String
            Return NameOf([cxy])
        End Function
        Public Shared Function [cxz]() As String
            Return NameOf([cxz])
        End Function
        Public Shared Function [cya]() As String
            Return NameOf([cya])
        End Function
        Public Shared Function [cyb]() As String
            Return NameOf([cyb])
        End Function
        Public Shared Function [cyi]() As String
            Return NameOf([cyi])
        End Function
        Public Shared Function [cyj]() As String
            Return NameOf([cyj])
        End Function
        Public Shared Function [cyl]() As String
            Return NameOf([cyl])
        End Function
        Public Shared Function [cym]() As String
            Return NameOf([cym])
        End Function
        Public Shared Function [cyn]() As String
            Return NameOf([cyn])
        End Function
        Public Shared Function [cyo]() As String
            Return NameOf([cyo])
        End Function
        Public Shared Function [cyp]() As String
            Return NameOf([cyp])
        End Function
        Public Shared Function [cyq]() As String
            Return NameOf([cyq])
        End Function
        Public Shared Function [cyr]() As String
            Return NameOf([cyr])
        End Function
        Public Shared Function [cys]() As String
            Return NameOf([cys])
        End Function
        Public Shared Function [cyt]() As String
            Return NameOf([cyt])
        End Function
        Public Shared Function [cyu]() As String
            Return NameOf([cyu])
        End Function
        Public Shared Function [cyv]() As String
            Return NameOf([cyv])
        End Function
        Public Shared Function [cyw]() As String
            Return NameOf([cyw])
        End Function
        Public Shared Function [cyx]() As String
            Return NameOf([cyx])
        End Function
        Public Shared Function [cze]() As String
            Return NameOf([cze])
        End Function
        Public Shared Function [czf]() As String
            Return NameOf([czf])
        End Function
        Public Shared Function [czg]() As String
            Return NameOf([czg])
        End Function
        Public Shared Function [czh]() As String
            Return NameOf([czh])
        End Function
        Public Shared Function [czi]() As String
            Return NameOf([czi])
        End Function
        Public Shared Function [czj]() As String
            Return NameOf([czj])
        End Function
        Public Shared Function [czk]() As String
            Return NameOf([czk])
        End Function
        Public Shared Function [czl]() As String
            Return NameOf([czl])
        End Function
        Public Shared Function [czm]() As String
            Return NameOf([czm])
        End Function
        Public Shared Function [czn]() As String
            Return NameOf([czn])
        End Function
        Public Shared Function [czo]() As String
            Return NameOf([czo])
        End Function
        Public Shared Function [czy]() As String
            Return NameOf([czy])
        End Function
        Public Shared Function [dac]() As String
            Return NameOf([dac])
        End Function
        Public Shared Function [dad]() As String
            Return NameOf([dad])
        End Function
        Public Shared Function [dae]() As String
            Return NameOf([dae])
        End Function
        Public Shared Function [daf]() As String
            Return NameOf([daf])
        End Function
        Public Shared Function [dag]() As String
            Return NameOf([dag])
        End Function
        Public Shared Function [dah]() As String
            Return NameOf([dah])
        End Function
        Public Shared Function [dan]() As String
            Return NameOf([dan])
        End Function
        Public Shared Function [dao]() As String
            Return NameOf([dao])
        End Function
        Public Shared Function [dap]() As String
            Return NameOf([dap])
        End Function
        Public Shared Function [daq]() As String
            Return NameOf([daq])
        End Function
        Public Shared Function [dar]() As String
            Return NameOf([dar])
        End Function
        Public Shared Function [das]() As String
            Return NameOf([das])
        End Function
        Public Shared Function [dat]() As String
            Return NameOf([dat])
        End Function
        Public Shared Function [dau]() As String
            Return NameOf([dau])
        End Function
        Public Shared Function [dav]() As String
            Return NameOf([dav])
        End Function
        Public Shared Function [daz]() As String
            Return NameOf([daz])
        End Function
        Public Shared Function [dba]() As String
            Return NameOf([dba])
        End Function
        Public Shared Function [dbx]() As String
            Return NameOf([dbx])
        End Function
        Public Shared Function [dby]() As String
            Return NameOf([dby])
        End Function
        Public Shared Function [dbz]() As String
            Return NameOf([dbz])
        End Function
        Public Shared Function [dck]() As String
            Return NameOf([dck])
        End Function
        Public Shared Function [dcl]() As String
            Return NameOf([dcl])
        End Function
        Public Shared Function [dcm]() As String
            Return NameOf([dcm])
        End Function
        Public Shared Function [dcn]() As String
            Return NameOf([dcn])
        End Function
        Public Shared Function [dco]() As String
            Return NameOf([dco])
        End Function
        Public Shared Function [dcp]() As String
            Return NameOf([dcp])
        End Function
        Public Shared Function [dcq]() As String
            Return NameOf([dcq])
        End Function
        Public Shared Function [dcr]() As String
            Return NameOf([dcr])
        End Function
        Public Shared Function [dcs]() As String
            Return NameOf([dcs])
        End Function
        Public Shared Function [dct]() As String
            Return NameOf([dct])
        End Function
        Public Shared Function [dcu]() As String
            Return NameOf([dcu])
        End Function
        Public Shared Function [dcv]() As String
            Return NameOf([dcv])
        End Function
        Public Shared Function [dcw]() As String
            Return NameOf([dcw])
        End Function
        Public Shared Function [dcx]() As String
            Return NameOf([dcx])
        End Function
        Public Shared Function [dcy]() As String
            Return NameOf([dcy])
        End Function
        Public Shared Function [dcz]() As String
            Return NameOf([dcz])
        End Function
        Public Shared Function [dda]() As String
            Return NameOf([dda])
        End Function
        Public Shared Function [ddb]() As String
            Return NameOf([ddb])
        End Function
        Public Shared Function [ddc]() As String
            Return NameOf([ddc])
        End Function
        Public Shared Function [ddd]() As String
            Return NameOf([ddd])
        End Function
        Public Shared Function [dde]() As String
            Return NameOf([dde])
        End Function
        Public Shared Function [ddf]() As String
            Return NameOf([ddf])
        End Function
        Public Shared Function [ddg]() As String
            Return NameOf([ddg])
        End Function
        Public Shared Function [ddh]() As String
            Return NameOf([ddh])
        End Function
        Public Shared Function [ddi]() As String
            Return NameOf([ddi])
        End Function
        Public Shared Function [ddj]() As String
            Return NameOf([ddj])
        End Function
        Public Shared Function [ddk]() As String
            Return NameOf([ddk])
        End Function
        Public Shared Function [ddl]() As String
            Return NameOf([ddl])
        End Function
        Public Shared Function [ddm]() As String
            Return NameOf([ddm])
        End Function
        Public Shared Function [ddn]() As String
            Return NameOf([ddn])
        End Function
        Public Shared Function [ddo]() As String
            Return NameOf([ddo])
        End Function
        Public Shared Function [ddp]() As String
            Return NameOf([ddp])
        End Function
        Public Shared Function [ddq]() As String
            Return NameOf([ddq])
        End Function
        Public Shared Function [ddr]() As String
            Return NameOf([ddr])
        End Function
        Public Shared Function [dds]() As String
            Return NameOf([dds])
        End Function
        Public Shared Function [ddt]() As String
            Return NameOf([ddt])
        End Function
        Public Shared Function [ddu]() As String
            Return NameOf([ddu])
        End Function
        Public Shared Function [ddv]() As String
            Return NameOf([ddv])
        End Function
        Public Shared Function [ddw]() As String
            Return NameOf([ddw])
        End Function
        Public Shared Function [ddx]() As String
            Return NameOf([ddx])
        End Function
        Public Shared Function [ddy]() As String
            Return NameOf([ddy])
        End Function
        Public Shared Function [ddz]() As String
            Return NameOf([ddz])
        End Function
        Public Shared Function [dea]() As String
            Return NameOf([dea])
        End Function
        Public Shared Function [deb]() As String
            Return NameOf([deb])
        End Function
        Public Shared Function [dec]() As String
            Return NameOf([dec])
        End Function
        Public Shared Function [ded]() As String
            Return NameOf([ded])
        End Function
        Public Shared Function [dee]() As String
            Return NameOf([dee])
        End Function
        Public Shared Function [def]() As String
            Return NameOf([def])
        End Function
        Public Shared Function [deg]() As String
            Return NameOf([deg])
        End Function
        Public Shared Function [deh]() As String
            Return NameOf([deh])
        End Function
        Public Shared Function [dei]() As String
            Return NameOf([dei])
        End Function
        Public Shared Function [dej]() As String
            Return NameOf([dej])
        End Function
        ''' <summary>The remote tree's view id (FileBrowserForm's designer makes a Guid of it): the empty Guid.</summary>
        Public Shared Function [dek]() As String
            Return Guid.Empty.ToString()
        End Function
        Public Shared Function [del]() As String
            Return NameOf([del])
        End Function
        Public Shared Function [dem]() As String
            Return NameOf([dem])
        End Function
        Public Shared Function [dfq]() As String
            Return NameOf([dfq])
        End Function
        Public Shared Function [dmu]() As String
            Return NameOf([dmu])
        End Function
        Public Shared Function [dmx]() As String
            Return NameOf([dmx])
        End Function
        Public Shared Function [dmy]() As String
            Return NameOf([dmy])
        End Function
        Public Shared Function [dmz]() As String
            Return NameOf([dmz])
        End Function
        Public Shared Function [dna]() As String
            Return NameOf([dna])
        End Function
        Public Shared Function [dnb]() As String
            Return NameOf([dnb])
        End Function
        Public Shared Function [dnc]() As String
            Return NameOf([dnc])
        End Function
        Public Shared Function [dnd]() As String
            Return NameOf([dnd])
        End Function
        Public Shared Function [dng]() As String
            Return NameOf([dng])
        End Function
        Public Shared Function [dnh]() As String
            Return NameOf([dnh])
        End Function
        Public Shared Function [dni]() As String
            Return NameOf([dni])
        End Function
        Public Shared Function [dnj]() As String
            Return NameOf([dnj])
        End Function
        Public Shared Function [dnk]() As String
            Return NameOf([dnk])
        End Function
        Public Shared Function [dnl]() As String
            Return NameOf([dnl])
        End Function
        Public Shared Function [dnm]() As String
            Return NameOf([dnm])
        End Function
        Public Shared Function [dnn]() As String
            Return NameOf([dnn])
        End Function
        Public Shared Function [dno]() As String
            Return NameOf([dno])
        End Function
        Public Shared Function [dnp]() As String
            Return NameOf([dnp])
        End Function
        Public Shared Function [dnq]() As String
            Return NameOf([dnq])
        End Function
        Public Shared Function [dnr]() As String
            Return NameOf([dnr])
        End Function
        Public Shared Function [dns]() As String
            Return NameOf([dns])
        End Function
        Public Shared Function [dnt]() As String
            Return NameOf([dnt])
        End Function
        Public Shared Function [dnu]() As String
            Return NameOf([dnu])
        End Function
        Public Shared Function [dny]() As String
            Return NameOf([dny])
        End Function
        Public Shared Function [dob]() As String
            Return NameOf([dob])
        End Function
        Public Shared Function [dod]() As String
            Return NameOf([dod])
        End Function
        Public Shared Function [doe]() As String
            Return NameOf([doe])
        End Function
        Public Shared Function [dof]() As String
            Return NameOf([dof])
        End Function
        Public Shared Function [dog]() As String
            Return NameOf([dog])
        End Function
        Public Shared Function [doh]() As String
            Return NameOf([doh])
        End Function
        Public Shared Function [dok]() As String
            Return NameOf([dok])
        End Function
        Public Shared Function [dom]() As String
            Return NameOf([dom])
        End Function
        Public Shared Function [don]() As String
            Return NameOf([don])
        End Function
        Public Shared Function [dop]() As String
            Return NameOf([dop])
        End Function
        Public Shared Function [doq]() As String
            Return NameOf([doq])
        End Function
        Public Shared Function [dor]() As String
            Return NameOf([dor])
        End Function
        Public Shared Function [dou]() As String
            Return NameOf([dou])
        End Function
        Public Shared Function [dov]() As String
            Return NameOf([dov])
        End Function
        Public Shared Function [dow]() As String
            Return NameOf([dow])
        End Function
        Public Shared Function [dox]() As String
            Return NameOf([dox])
        End Function
        Public Shared Function [doy]() As String
            Return NameOf([doy])
        End Function
        Public Shared Function [doz]() As String
            Return NameOf([doz])
        End Function
        Public Shared Function [dpa]() As String
            Return NameOf([dpa])
        End Function
        Public Shared Function [dpb]() As String
            Return NameOf([dpb])
        End Function
        Public Shared Function [dpc]() As String
            Return NameOf([dpc])
        End Function
        Public Shared Function [dpd]() As String
            Return NameOf([dpd])
        End Function
        Public Shared Function [hlq]() As String
            Return NameOf([hlq])
        End Function
        Public Shared Function [hlu]() As String
            Return NameOf([hlu])
        End Function
        Public Shared Function [hlx]() As String
            Return NameOf([hlx])
        End Function
        Public Shared Function [Β]() As String
            Return NameOf([Β])
        End Function
        Public Shared Function [έ]() As String
            Return NameOf([έ])
        End Function
        Public Shared Function [λ]() As String
            Return NameOf([λ])
        End Function
        Public Shared Function [Є]() As String
            Return NameOf([Є])
        End Function
        Public Shared Function [Ї]() As String
            Return NameOf([Ї])
        End Function
        Public Shared Function [г]() As String
            Return NameOf([г])
        End Function
        Public Shared Function [н]() As String
            Return NameOf([н])
        End Function
        Public Shared Function [у]() As String
            Return NameOf([у])
        End Function
        Public Shared Function [ҝ]() As String
            Return NameOf([ҝ])
        End Function

    End Class
End Namespace
