namespace TelviNix {
	public partial class ChounnatAndRule:SortingEngine {
		/// <summary>
		/// Like placeMultiDimensionArray, but the cells are compared by ref through
		/// collateStringWithNormalizedOutput, so the sorted column ends up holding normalised text.
		/// </summary>
		private object placeMultiDimensionArrayWithNormalizedOutput(ref string[,] strArray, int i, int j, ref int k, int colNum, int rowSize, int colSize) {
			int l=i+1;
			k=j;
			while (l<=k) {
				while (colEng.collateStringWithNormalizedOutput(ref strArray[k, colNum], ref strArray[i, colNum])==1) {  //higher
					k=k-1;
				}
				byte colResult= colEng.collateStringWithNormalizedOutput(ref strArray[l, colNum], ref strArray[i, colNum]);
				while ((colResult==0 | colResult==2) & l<rowSize) {
					l=l+1;
					if (l<rowSize) {
						colResult= colEng.collateStringWithNormalizedOutput(ref strArray[l, colNum], ref strArray[i, colNum]);
					}
				}
				if (l<k) {
					exchangeRow(ref strArray, l, k, rowSize, colSize);
					l=l+1;
					k=k-1;
				}
			}//End while
			exchangeRow(ref strArray, i, k, rowSize, colSize);
			return null;
		}//Place
	}
}
