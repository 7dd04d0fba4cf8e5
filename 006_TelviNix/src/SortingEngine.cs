using System;
namespace TelviNix {
	
/// <summary>
/// SortingEngine is an abstract class. Thi sis the parent class of
/// ChounnatAndRule, chounnatRule and GeneralRule classes. In this class, there is an
/// instance names colEng that takes charge of handling the collation process. In addition,
/// number instance is presented and it can be used to count the number of steps of the quick sort. 
/// </summary>
public abstract class SortingEngine {

		/// <summary>
		/// Counts the number of steps of the quick sort.
		/// </summary>
		public double number;
		
		/// <summary>
		/// Collation engine.
		/// </summary>
		protected CalmeLor.CollationEngine colEng;
		
		/// <summary>
		/// Constructor of the SortingEngine class.
		/// </summary>
		public SortingEngine() {
			// Every sorter creates its own collation engine in this constructor, so the subclasses
			// never need to create one. number starts at 0 and only ever grows, so callers reset
			// it between sorts if they want a per-sort count.
			this.colEng = new CalmeLor.CollationEngine();
		}

		/// <summary>
		/// Abstract method for the sorting one dimension method.
		/// </summary>
		/// <param name="strArray">
		/// String array.
		/// </param>
		public abstract void sort (ref string[] strArray);

		/// <summary>
		/// Virtual method for the sorting one dimension normalized method.
		/// </summary>
		/// <param name="strArray">
		/// String array.
		/// </param>
		public virtual void sortWithNormalisedOutput (ref string[] strArray) {}

		/// <summary>
		/// Abstract method for the sorting multidimensional array method.
		/// </summary>
		/// <param name="strArray">
		/// Multidimensional string array that is going te to sorted.
		/// </param>
		/// <param name="colNum">
		/// Column number of the multidimensional string array.
		/// </param>
		/// <param name="rowSize">
		/// Row size of the multidimensional string array.
		/// </param>
		/// <param name="colSize">
		/// Column size of the multidimensional string array.
		/// </param>
		public abstract void sortMultiDimensionArray(ref string[,] strArray, int colNum, int rowSize, int colSize);

		/// <summary>
		/// Virtual method for the sorting multidimensional array normalized method.
		/// </summary>
		/// <param name="strArray">
		/// Multidimensional string array that is going te to sorted.
		/// </param>
		/// <param name="colNum">
		/// Column number of the multidimensional string array.
		/// </param>
		/// <param name="rowSize">
		/// Row size of the multidimensional string array.
		/// </param>
		/// <param name="colSize">
		/// Column size of the multidimensional string array.
		/// </param>
		public virtual void sortMultiDimensionArrayWithNormalizedOutput(ref string[,] strArray, int colNum, int rowSize, int colSize) {}
}//SortingEngine
}
