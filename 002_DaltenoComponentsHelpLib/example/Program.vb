Imports System.Windows.Forms
Imports Dalteno.Components.HelpLib
Imports Dalteno.Components.HelpLib.RoboEngine

''' <summary>
''' Sets context help on a form's control, launches it as F1 would, and asks a RoboHelp server
''' (host:port, the first argument) for its state, a search and a help window.
''' </summary>
Module Program
    Sub Main(ByVal args As String())
        Dim server As String = If(args.Length > 0, args(0), "127.0.0.1:8089")

        ' The provider keeps each help setting per control, so every Get call on the text box must
        ' run inside this block, before the form, text box and provider are disposed.
        Using form As New Form, customer As New TextBox, help As New HelpInfoProvider
            form.Controls.Add(customer)
            help.SetHelpMode(customer, HelpInfoProvider.HelpModes.OffLineMode)
            help.SetHelpNameSpaceOffLine(customer, "Guide.chm")
            help.SetHelpOffLineFormat(customer, HelpInfoProvider.HelpInfoFormats.HTMLChmHelp)
            help.SetHelpNavigator(customer, HelpInfoProvider.HelpContext.Context)
            help.SetHelpTopicNum(customer, 3)

            ' Each setting is read back for the one control and passed to LaunchHelp. The online
            ' namespace and online format were never set here, so they come back as whatever the
            ' provider holds by default.
            HelpHelper.LaunchHelp(help.GetHelpMode(customer), help.GetHelpNavigator(customer), help.GetHelpTopicNum(customer),
                                  help.GetHelpOnLineFormat(customer), help.GetHelpOffLineFormat(customer),
                                  help.GetHelpNameSpaceOnLine(customer), help.GetHelpNameSpaceOffLine(customer))
            Console.WriteLine("Help launched: {0}, topic {1}", help.GetHelpNameSpaceOffLine(customer), help.GetHelpTopicNum(customer))
        End Using

        Dim engine As New CRoboEngine
        Console.WriteLine("Server {0} online: {1}", server, engine.IsServerOnline(server))
        ' Search may return Nothing, which the check below allows for. NextItem returns Nothing
        ' after the last hit, and that ends the loop.
        Dim results As CRoboEngineResultEnum = engine.Search(server, String.Empty, "query")
        If results IsNot Nothing Then
            Dim hit As CRoboEngineResult = results.NextItem()
            While hit IsNot Nothing
                Console.WriteLine("Found: {0} ({1}), rank {2}", hit.m_strTitle, hit.m_strURL, hit.m_nRank)
                hit = results.NextItem()
            End While
        End If
        ' "Context" and "3" are the navigator name and topic number as strings, the same form
        ' ShowRoboWindow builds with navigator.ToString and topic.ToString. There the last
        ' argument is the address path; here it is left empty.
        Dim window As CRoboEngineWindow = engine.RoboWindow(server, "Context", "3", String.Empty)
        If window IsNot Nothing Then Console.WriteLine("Help window: {0}", window.m_strHelpURL)
    End Sub
End Module
