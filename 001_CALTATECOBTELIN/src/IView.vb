''' <summary>
''' An MDI view that SetViewCommand and ShowChartCommand create by reflection. Init receives the
''' view's ui:View config node (toolbars). The view is shown only when License.FeatureLevel is at
''' least FeatureLevel, and ConnectionRequired makes the command wait for a QuickBooks session.
''' </summary>
Public Interface IView
    Sub Display(ByVal Parms As CommandParameterCollection)
    Sub Init(ByVal Config As System.Xml.XmlElement)
    ReadOnly Property ConnectionRequired() As Boolean
    ReadOnly Property FeatureLevel() As Integer
End Interface
