/*
 * Reads and updates the site's company profile and logo, and looks up practice names and notices.
 * Each method runs one stored procedure through a new SQLHelper. UpdateCompany and
 * UpDateCompanyPicture return RunProc's int and rewrap any exception. The read methods return an
 * open SqlDataReader that the caller must close, and they rewrap only SqlException.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Web;

	/// <summary>
	/// Holds no state; every method creates its own SQLHelper, so calls are independent of one
	/// another.
	/// </summary>
	public class wan_Company
	{	
		public wan_Company()
		{
		}

		/// <summary>
		/// 查询公司信息
		/// </summary>
		public SqlDataReader GetCompany()
		{
			SQLHelper obj = new SQLHelper();
			SqlDataReader objSDR=null;
			try
			{
				// Runs Pr_GetCompany with no parameters; the reader comes back open for the caller
				// to close.
				obj.RunProc("Pr_GetCompany",out objSDR);
			}
			catch(SqlException e)
			{
				throw new Exception(e.Message,e);
			}
			return objSDR;
		}
		/// <summary>
		/// 查询公司LOGO 
		/// </summary>
		public SqlDataReader GetCompanyLogo()
		{
			SQLHelper obj = new SQLHelper();
			SqlDataReader objSDR=null;
			try
			{
				// Runs Pr_GetCompanyLogo and returns the open reader; UpDateCompanyPicture below
				// sets the value that the logo is read from.
				obj.RunProc("Pr_GetCompanyLogo",out objSDR);
			}
			catch(SqlException e)
			{
				throw new Exception(e.Message,e);
			}
			return objSDR;
		}

		/// <summary>
		/// 修改公司信息 后台较正的 页面
		/// </summary>
		public int UpdateCompany(string sCompanyName, string sCompanyInfo, string sCompanyPhone,
			string sCompanyQQ, string sCompanyEmail, string sCompanyFax, string sCompanyAddress,
			string sCompanyPost, string sCompanyPolice, string sCompanyTitle)
		{
			SQLHelper obj = new SQLHelper();
			// All ten fields are always sent in one call, each as a VarChar of the size shown, for
			// example @CompanyInfo up to 6000 and @CompanyAddress up to 255.
			SqlParameter[] Params ={			
									obj.CreateInParam("@CompanyName",SqlDbType.VarChar,200,sCompanyName),
									obj.CreateInParam("@CompanyInfo",SqlDbType.VarChar,6000,sCompanyInfo),
									obj.CreateInParam("@CompanyPhone",SqlDbType.VarChar,50,sCompanyPhone),
									obj.CreateInParam("@CompanyQQ",SqlDbType.VarChar,50,sCompanyQQ),
									obj.CreateInParam("@CompanyEmail",SqlDbType.VarChar,50,sCompanyEmail),
									obj.CreateInParam("@CompanyFax",SqlDbType.VarChar,50,sCompanyFax),
									obj.CreateInParam("@CompanyAddress",SqlDbType.VarChar,255,sCompanyAddress),
									obj.CreateInParam("@CompanyPost",SqlDbType.VarChar,50,sCompanyPost),
									obj.CreateInParam("@CompanyPolice",SqlDbType.VarChar,200,sCompanyPolice),
									obj.CreateInParam("@CompanyTitle",SqlDbType.VarChar,1000,sCompanyTitle)
								};
			try
			{
				// Returns RunProc's int unchanged; any exception type is rewrapped with the
				// original kept as InnerException.
				return obj.RunProc("Pr_UpDateCompany",Params);
			}
			catch(Exception e)
			{
				throw new Exception(e.Message,e);
			}
		}
		/// <summary>
		/// 查询公司信息 仅电话信息
		/// </summary>
		public SqlDataReader GetCompanyPhone()
		{
			SQLHelper obj = new SQLHelper();
			SqlDataReader objSDR=null;
			try
			{
				// Runs Pr_GetCompanyPhone and returns its reader, following the same pattern as
				// GetCompany.
				obj.RunProc("Pr_GetCompanyPhone",out objSDR);
			}
			catch(SqlException e)
			{
				throw new Exception(e.Message,e);
			}
			return objSDR;
		}
		/// <summary>
		/// 修改公司网页logo
		/// </summary>
		public int UpDateCompanyPicture(string sUrl)
		{
			SQLHelper obj = new SQLHelper();
			SqlParameter[] Params ={			
									obj.CreateInParam("@Url",SqlDbType.VarChar,255,sUrl)
									};
			try
			{
				// The URL is sent as a VarChar of 255, and the procedure's int result is returned
				// as is.
				return obj.RunProc("Pr_UpDateCompanyPicture",Params);
			}
			catch(Exception e)
			{
				throw new Exception(e.Message,e);
			}
		}
		/// <summary>
		/// 绑定网页公司名称
		/// </summary>
		/// <returns></returns>
		public SqlDataReader GetCompanyName()
		{
			SQLHelper obj = new SQLHelper();
			SqlDataReader objSDR=null;
			try
			{
				// Runs Pr_GetCompanyName and returns its open reader.
				obj.RunProc("Pr_GetCompanyName",out objSDR);
			}
			catch(SqlException e)
			{
				throw new Exception(e.Message,e);
			}
			return objSDR;
		}
		/// <summary>
		/// 在线QQ
		/// </summary>
		public SqlDataReader GetCompanyQQ()
		{
			SQLHelper obj = new SQLHelper();
			SqlDataReader objSDR=null;
			try
			{
				// Runs Pr_GetCompanyQQ; only SqlException is rewrapped, and other errors pass up
				// unchanged.
				obj.RunProc("Pr_GetCompanyQQ",out objSDR);
			}
			catch(SqlException e)
			{
				throw new Exception(e.Message,e);
			}
			return objSDR;
		}
		/// <summary>
		/// 通过诊所ID获得诊所名称
		/// </summary>
		public SqlDataReader GetPracticeName(int nPracticeID)
		{
			SQLHelper obj = new SQLHelper();
			SqlDataReader objSDR=null;

			SqlParameter[] Params ={			
									obj.CreateInParam("@PracticeID",SqlDbType.Int,4,nPracticeID)
									};
			try
			{
				// This calls Pr_GetPracticeByID; the columns that come back are whatever that
				// procedure selects.
				obj.RunProc("Pr_GetPracticeByID",Params,out objSDR);
			}
			catch(SqlException e)
			{
				throw new Exception(e.Message,e);
			}
			return objSDR;
		}
		//---------------------------诊所公告---------------------------------------
		/// <summary>
		/// 查看诊所公告
		/// </summary>
		public SqlDataReader GetPracticeNotice(int nPracticeID)
		{
			SQLHelper obj = new SQLHelper();
			SqlDataReader objSDR=null;

			SqlParameter[] Params ={			
									obj.CreateInParam("@PracticeID",SqlDbType.Int,4,nPracticeID)
									   };
			try
			{
				// Filters notices by the Int @PracticeID and returns the open reader.
				obj.RunProc("Pr_GetPracticeNotice",Params,out objSDR);
			}
			catch(SqlException e)
			{
				throw new Exception(e.Message,e);
			}
			return objSDR;
		}

		/// <summary>
		/// 根据公告ID查看诊所公告
		/// </summary>
		public SqlDataReader GetPracticeNoticeByID(int nNoticeID)
		{
			SQLHelper obj = new SQLHelper();
			SqlDataReader objSDR=null;

			SqlParameter[] Params ={			
									obj.CreateInParam("@NoticeID",SqlDbType.Int,4,nNoticeID)
								   };
			try
			{
				// Fetches one notice by @NoticeID; the caller must close the reader.
				obj.RunProc("Pr_GetPracticeNoticeByID",Params,out objSDR);
			}
			catch(SqlException e)
			{
				throw new Exception(e.Message,e);
			}
			return objSDR;
		}
	}
