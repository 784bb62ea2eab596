' Converts branch objects to and from LitJson data using one fixed set of key names, so a branch
' can make a round trip through JSON. JsonDataToCLMBranch reads each key by name into the matching
' property and then attaches the given kernel. CLMBranchToJsonData writes the same keys back into
' a JSON object. The two key lists must stay in step: a key on one side only is lost on the round
' trip, and reading expects every key to be present.
Imports LitJson
Imports LMHypKernelWrp11
Public Module Helpers

  Public Function JsonDataToCLMBranch(data As JsonData, kernel As Object) As CLMBranch
    Dim o As New CLMBranch
    ' Each assignment relies on LitJson's conversion from JsonData to the property's type, so the
    ' stored value must already hold a matching JSON type.
    o.LinkTo = data("LinkTo")
    o.GadgetID = data("GadgetID")
    o.Parameter = data("Parameter")
    o.CmdShow = data("CmdShow")
    o.IsProgDependant = data("IsProgDependant")
    ' A JSON number can be stored as a double or as an integer, so its stored type is checked
    ' first. The If gives both branches a common Double type, so 1.5 stays 1.5 and 2 becomes 2.0.
    o.delay = If(data("delay").IsDouble, CDbl(data("delay")), CInt(data("delay")))
    o.IsShowStamp = data("IsShowStamp")
    o.BranchName = data("BranchName")
    o.jQEffect = data("jQEffect")
    o.UserString = data("UserString")
    o.DefBranchOnDepExeRetCode = data("DefBranchOnDepExeRetCode")
    o.IsCloseApp = data("IsCloseApp")
    o.BrowserOpenInNewWindow = data("BrowserOpenInNewWindow")
    o.BrowserStatus = data("BrowserStatus")
    o.BrowserMenuBar = data("BrowserMenuBar")
    o.BrowserToolBar = data("BrowserToolBar")
    o.BrowserScrollBar = data("BrowserScrollBar")
    o.BrowserResizeEnable = data("BrowserResizeEnable")
    o.BrowserSetDefaultWH = data("BrowserSetDefaultWH")
    o.BrowserW = data("BrowserW")
    o.BrowserH = data("BrowserH")
    o.BrowserWindowName = data("BrowserWindowName")
    o.Title = data("Title")

    ' The kernel is not part of the JSON, so the caller must supply it on every conversion.
    o.SetKernel(kernel)
    Return o
  End Function

  Public Function CLMBranchToJsonData(branch As CLMBranch) As JsonData
    Dim result As New JsonData
    ' Marks the new JsonData as a JSON object, so the branch is written out as key/value pairs.
    result.SetJsonType(JsonType.Object)
    result("LinkTo") = branch.LinkTo
    result("GadgetID") = branch.GadgetID
    result("Parameter") = branch.Parameter
    result("CmdShow") = branch.CmdShow
    result("IsProgDependant") = branch.IsProgDependant
    ' Written as a number; reading it back goes through the double/integer check in
    ' JsonDataToCLMBranch.
    result("delay") = branch.delay
    result("IsShowStamp") = branch.IsShowStamp
    result("BranchName") = branch.BranchName
    result("jQEffect") = branch.jQEffect
    result("UserString") = branch.UserString
    result("DefBranchOnDepExeRetCode") = branch.DefBranchOnDepExeRetCode
    result("IsCloseApp") = branch.IsCloseApp
    result("BrowserOpenInNewWindow") = branch.BrowserOpenInNewWindow
    result("BrowserStatus") = branch.BrowserStatus
    result("BrowserMenuBar") = branch.BrowserMenuBar
    result("BrowserToolBar") = branch.BrowserToolBar
    result("BrowserScrollBar") = branch.BrowserScrollBar
    result("BrowserResizeEnable") = branch.BrowserResizeEnable
    result("BrowserSetDefaultWH") = branch.BrowserSetDefaultWH
    result("BrowserW") = branch.BrowserW
    result("BrowserH") = branch.BrowserH
    result("BrowserWindowName") = branch.BrowserWindowName
    result("Title") = branch.Title

    Return result
  End Function

    End Module
