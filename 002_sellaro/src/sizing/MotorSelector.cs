namespace sellaro.sizing
{
	public interface MotorSelector
	{
		int ComputeSolutions();
		/// <summary>
		/// Counts solutions within the range i to j.
		/// </summary>
		int ComputeSolutions(int i, int j);
		/// <summary>
		/// Obtains a solution to the motion profile.
		/// </summary>
		/// <param name="i">The zero-based index of the solution to be returned</param>
		/// <returns>MotorSolution</returns>
		MotorSolution getSolution(int i);

		/// <summary>
		/// Valid getSolution indexes run from 0 to this value minus 1.
		/// </summary>
		int TotalSolutionCount {get;}
	}
}
