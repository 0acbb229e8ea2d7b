using System;

namespace SoldeTec {
	// Editor document interface 
	public interface IDocumentEditor : IDisposable {
		// Устанавливает данные для документа
		// data - Данные документа как байты
		void SetData(byte[] data);
		
		// Получите данные документа
		// Returns: Данные документа как байты
		byte[] GetData();

		// A link on tab which contains document
		// Returns: A link on tab
		Tab Tab { get; set; }
	}
}
