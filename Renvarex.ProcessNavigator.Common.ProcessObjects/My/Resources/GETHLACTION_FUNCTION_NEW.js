function GetHLAction(objShape, intIndex)
{
	// A shape with one hyperlink follows it; a shape with several shows them as a menu.
	var colLinks = objShape.getElementsByTagName("Hyperlink");
	if (colLinks.length == 1) {
		return "javascript:parent.location.href='" + CreateHLObj(colLinks[0]).href + "'";
	}
	if (colLinks.length > 1) {
		return "javascript:ShowMenu(" + intIndex + ")";
	}
	return "javascript:void(0)";
}
