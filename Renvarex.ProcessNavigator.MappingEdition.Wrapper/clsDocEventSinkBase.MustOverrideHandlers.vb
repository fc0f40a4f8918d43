Imports Visio = Microsoft.Office.Interop.Visio

''' <summary>
''' The Visio event handlers that VisEventProc calls and each document type's sink supplies.
''' </summary>
Partial Public MustInherit Class clsDocEventSinkBase

	''' <summary>
	''' Each non-abstract sink derived from this class must implement all of these handlers; the
	''' document-level ones receive only the page, document or master concerned.
	''' </summary>
	Protected MustOverride Sub docObj_PageAdded(ByVal Page As Visio.Page)
	Protected MustOverride Sub docObj_BeforePageDelete(ByVal Page As Visio.Page)
	Protected MustOverride Sub docObj_BeforeDocumentSave(ByVal doc As Visio.Document)
	Protected MustOverride Sub docObj_BeforeDocumentSaveAs(ByVal doc As Visio.Document)
	Protected MustOverride Sub docObj_DocumentSaved(ByVal doc As Visio.Document)
	Protected MustOverride Sub docObj_DocumentSavedAs(ByVal doc As Visio.Document)
	Protected MustOverride Sub docObj_MasterAdded(ByVal Master As Visio.Master)
	''' <summary>
	''' The page-level handlers receive the page as pagObj, followed by the shape, cell or
	''' connections involved.
	''' </summary>
	Protected MustOverride Sub pagObj_ShapeAdded(ByVal pagObj As Visio.Page, ByVal Shape As Visio.Shape)
	Protected MustOverride Sub pagObj_BeforeShapeDelete(ByVal pagObj As Visio.Page, ByVal Shape As Visio.Shape)
	Protected MustOverride Sub pagObj_CellChanged(ByVal pagObj As Visio.Page, ByVal Cell As Visio.Cell)
	''' <summary>
	''' ConnectionsAdded and ConnectionsDeleted take a Visio Connects collection, so one call can
	''' carry more than one connection.
	''' </summary>
	Protected MustOverride Sub pagObj_ConnectionsAdded(ByVal pagObj As Visio.Page, ByVal Connects As Visio.Connects)
	Protected MustOverride Sub pagObj_ConnectionsDeleted(ByVal pagObj As Visio.Page, ByVal Connects As Visio.Connects)

End Class
