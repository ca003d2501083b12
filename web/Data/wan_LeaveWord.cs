/*
 * Stores, lists, replies to and deletes visitor messages, and runs one top-5 listing query. Each
 * method wraps one stored procedure using a fresh SQLHelper. Inserts and replies return RunProc's
 * int, deletion returns nothing, and queries return an open SqlDataReader the caller must close.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Web;

	public class wan_LeaveWord
	{	
		public wan_LeaveWord()
		{
		}
	
		/// <summary>
		/// 所有留言
		/// </summary>
		public SqlDataReader GetLeaveWord()
		{
			SQLHelper obj = new SQLHelper();
			SqlDataReader objSDR=null;
			try
			{
				// Runs Pr_GetLeaveWord with no parameters and returns its open reader.
				obj.RunProc("Pr_GetLeaveWord",out objSDR);
			}
			catch(SqlException e)
			{
				throw new Exception(e.Message,e);
			}
			return objSDR;
		}
		/// <summary>
		/// 插入留言
		/// </summary>
		public int AddLeaveWord(string sNickName, string sEmail, string sQQ, string sLeaveTitle, string sLeaveBody)
		{
			SQLHelper obj = new SQLHelper();
			// Sizes limit each field, for example @NickName to 100, @Email to 255 and @LeaveBody
			// to 6000.
			SqlParameter[] Params ={			
										obj.CreateInParam("@NickName", SqlDbType.VarChar, 100, sNickName),
										obj.CreateInParam("@Email", SqlDbType.VarChar, 255, sEmail),
										obj.CreateInParam("@QQ", SqlDbType.VarChar, 50, sQQ),
										obj.CreateInParam("@LeaveTitle", SqlDbType.VarChar, 100, sLeaveTitle),
										obj.CreateInParam("@LeaveBody", SqlDbType.VarChar, 6000, sLeaveBody)
									};
			try
			{
				// Any exception type is caught and rewrapped, keeping the original as
				// InnerException.
				return obj.RunProc("Pr_AddLeaveWord",Params);
			}
			catch(Exception e)
			{
				throw new Exception(e.Message,e);
			}
		}

		/// <summary>
		/// 所有留言
		/// </summary>
		public SqlDataReader GetLeaveWordAll()
		{
			SQLHelper obj = new SQLHelper();
			SqlDataReader objSDR=null;
			try
			{
				obj.RunProc("Pr_GetLeaveWordAll",out objSDR);
			}
			catch(SqlException e)
			{
				throw new Exception(e.Message,e);
			}
			return objSDR;
		}
		/// <summary>
		/// 删除留言
		/// </summary>
		public void DeleteLeaveword(int nLeaveID)
		{
			SQLHelper obj = new SQLHelper();
			SqlParameter[] Params ={	
										obj.CreateInParam("@LeaveID",SqlDbType.Int,4,nLeaveID)
									};
			try
			{
				// The int from RunProc is ignored, so the caller only learns of failure through an
				// exception.
				obj.RunProc("Pr_DeleteLeaveWord",Params);
			}
			catch(Exception e)
			{
				// The message goes to SQLHelper.CreateErrorMsg before the rethrow, as in
				// DeleteBusiness.
				SQLHelper.CreateErrorMsg(e.Message);
				throw new Exception(e.Message,e);
			}
				
		}
		/// <summary>
		/// 回复
		/// </summary>
		public int UpdateLeaveWord(int nLeaveID, string sReplyContent, int nUserID)
		{
			SQLHelper obj = new SQLHelper();
			// @ReplyContent is a VarChar of 100, much smaller than the 6000 allowed for
			// @LeaveBody.
			SqlParameter[] Params ={			
										obj.CreateInParam("@LeaveID",SqlDbType.Int,4,nLeaveID),
										obj.CreateInParam("@ReplyContent",SqlDbType.VarChar,100,sReplyContent),
										obj.CreateInParam("@UserID",SqlDbType.Int,4,nUserID)
									  };
			try
			{
				return obj.RunProc("Pr_UpDateLeaveWord ",Params);
			}
			catch(Exception e)
			{
				throw new Exception(e.Message,e);
			}
		}
		/// <summary>
		/// 根据ID查询留言 （回复的时候要加载留言的标题和内容）
		/// </summary>
		public SqlDataReader GetLeaveWordByID(int nLeaveID)
		{
			SQLHelper obj = new SQLHelper();
			SqlDataReader objSDR=null;

			SqlParameter[] Params ={			
									obj.CreateInParam("@LeaveID",SqlDbType.Int,4,nLeaveID)
									};
			try
			{
				// Unlike the other readers, this one rewraps every exception type, not only
				// SqlException.
				obj.RunProc("Pr_GetLeaveWordByID",Params,out objSDR);
			}
			catch(Exception e)
			{
				throw new Exception(e.Message,e);
			}
			return objSDR;
		}
		/// <summary>
		/// Runs Pr_GetMoveMentTop5 with no parameters and returns its open reader for the caller to
		/// close.
		/// </summary>
		public SqlDataReader GetMoveMentTop5()
		{
			SQLHelper obj = new SQLHelper();
			SqlDataReader objSDR=null;
			try
			{
				obj.RunProc("Pr_GetMoveMentTop5",out objSDR);
			}
			catch(SqlException e)
			{
				throw new Exception(e.Message,e);
			}
			return objSDR;
		}
	}
