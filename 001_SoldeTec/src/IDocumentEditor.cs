using System;

namespace SoldeTec {
	// Editor document interface 
	public interface IDocumentEditor : IDisposable {
		// Sets the document's data
		// data - The document's data as bytes
		void SetData(byte[] data);
		
		// Gets the document's data
		// Returns: The document's data as bytes
		byte[] GetData();

		// A link on tab which contains document
		// Returns: A link on tab
		Tab Tab { get; set; }
	}
}
