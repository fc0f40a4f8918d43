function CreateHLObj(objLinkNode)
{
	// Address, sub-address and description of one hyperlink element of data.xml.
	var strAddress = objLinkNode.getAttribute("Address") || "";
	var strSubAddress = objLinkNode.getAttribute("SubAddress") || "";
	var objLink = new Object();
	objLink.href = strAddress + (strSubAddress != "" ? "#" + strSubAddress : "");
	objLink.description = objLinkNode.getAttribute("Description") || objLink.href;
	objLink.newWindow = (objLinkNode.getAttribute("NewWindow") == "1");
	return objLink;
}
