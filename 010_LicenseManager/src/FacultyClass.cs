/*
 * Holds one class's code and name as a plain read-only record.
 */
namespace LicenseManager
{
	/// <summary>
	/// Summary description for FacultyClass.
	/// </summary>
	public class FacultyClass
	{
		/// <summary>
		/// These fields are public because the properties have no setters, so GetFacultyClasses
		/// fills them directly.
		/// </summary>
		public string m_ClassCode;
		public string m_ClassName;

		public string ClassCode
		{
			get
			{
				return m_ClassCode;
			}
		}

		public string ClassName
		{
			get
			{
				return m_ClassName;
			}
		}
		public FacultyClass()
		{
		}
	}
}
