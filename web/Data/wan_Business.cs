/*
 * Wraps each business-order stored procedure in its own method. Every call builds a fresh
 * SQLHelper, packs its arguments into typed input SqlParameters and runs one named procedure.
 * AddBusiness and UpDateShengHe return the int from RunProc. The query methods return the
 * SqlDataReader that RunProc fills through its out argument, still open, for the caller to read
 * and close. No method keeps state, so they can be called in any order. Failures are rethrown as a
 * plain Exception with the original message, and the first exception is kept as InnerException.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Web;

	/// <summary>
	/// Has no fields and an empty constructor, so a new instance per page or call behaves the same
	/// as a shared one.
	/// </summary>
	public class wan_Business
	{	
		public wan_Business()
		{
		}

		/// <summary>
		/// 插入生意单
		/// </summary>
		public int AddBusiness(int nGameID,string sGameMessage,string sBGameID,string sGameTask,string sDelayTime,DateTime sGameStart,string sModeTime,
			string sQQ,string sMobile,string sPhone,string sPracticeName,string sPracticeID,string sPay,string sCard,string sAgreemet)
		{
			SQLHelper obj = new SQLHelper();
			// Each argument becomes an input parameter with the SQL type and size shown. For
			// example, @GameID is a 4-byte Int, @GameMessage a VarChar of 500, and @Agreemet a
			// Text of size 16000 for long agreement bodies.
			SqlParameter[] Params ={			
								 obj.CreateInParam("@GameID",SqlDbType.Int,4,nGameID),
								 obj.CreateInParam("@GameMessage",SqlDbType.VarChar,500,sGameMessage),
								 obj.CreateInParam("@BGameID",SqlDbType.VarChar,50,sBGameID),
								 obj.CreateInParam("@GameTask",SqlDbType.VarChar,200,sGameTask),
								 obj.CreateInParam("@DelayTime",SqlDbType.VarChar,50,sDelayTime),
								 obj.CreateInParam("@GameStart",SqlDbType.DateTime,8,sGameStart),
								 obj.CreateInParam("@ModeTime",SqlDbType.VarChar,50,sModeTime),
								 obj.CreateInParam("@QQ",SqlDbType.VarChar,20,sQQ),
								 obj.CreateInParam("@Mobile",SqlDbType.VarChar,20,sMobile),
								 obj.CreateInParam("@Phone",SqlDbType.VarChar,20,sPhone),
								 obj.CreateInParam("@PracticeName",SqlDbType.VarChar,200,sPracticeName),
								 obj.CreateInParam("@PracticeID",SqlDbType.Int,4,sPracticeID),
								 obj.CreateInParam("@Pay",SqlDbType.Money,8,sPay),
								 obj.CreateInParam("@Card",SqlDbType.VarChar,50,sCard),
								 obj.CreateInParam("@Agreemet",SqlDbType.Text,16000,sAgreemet)
							 };
			// The catch below accepts every exception type, not only SqlException, so callers
			// always receive System.Exception with the original as InnerException.
			try
			{
				// The int from RunProc goes straight back to the caller; this method does no check
				// on it.
				return obj.RunProc("Pr_AddBusiness",Params);
			}
			catch(Exception e)
			{
				throw new Exception(e.Message,e);
			}
		}
		/// <summary>
		/// 查询所有生意单列表（请求成功的）
		/// </summary>
		public SqlDataReader GetBusiness()
		{
			SQLHelper obj = new SQLHelper();
			SqlDataReader objSDR=null;
			try
			{
				// This is the RunProc overload without parameters; it hands back the reader
				// through the out argument instead of a return value.
				obj.RunProc("Pr_GetBusiness",out objSDR);
			}
			catch(SqlException e)
			{
				// Only SqlException is rewrapped here; any other exception type from RunProc
				// passes up unchanged.
				throw new Exception(e.Message,e);
			}
			// The reader is returned still open, and the caller owns it and must close it once
			// reading is done.
			return objSDR;
		}
		/// <summary>
		/// 显示生意单
		/// </summary>
		public SqlDataReader GetBusinessByGameID(int nGameID)
		{
			SQLHelper obj = new SQLHelper();
			SqlDataReader objSDR=null;

			// A single Int parameter selects rows by game, using the same 4-byte @GameID type as
			// AddBusiness.
			SqlParameter[] Params ={			
									obj.CreateInParam("@GameID",SqlDbType.Int,4,nGameID)
									};
			try
			{
				obj.RunProc("Pr_GetBusinessByGameID",Params,out objSDR);
			}
			catch(SqlException e)
			{
				throw new Exception(e.Message,e);
			}
			return objSDR;
		}

		/// <summary>
		/// 显示生意单
		/// </summary>
		public SqlDataReader GetBusinessByQQ(string sQQ)
		{
			SQLHelper obj = new SQLHelper();
			SqlDataReader objSDR=null;

			// @QQ is declared VarChar of 20, the same size AddBusiness uses when storing it.
			SqlParameter[] Params ={			
									obj.CreateInParam("@QQ",SqlDbType.VarChar,20,sQQ)
									};
			try
			{
				obj.RunProc("Pr_GetBusinessByQQ",Params,out objSDR);
			}
			catch(SqlException e)
			{
				throw new Exception(e.Message,e);
			}
			return objSDR;
		}
		/// <summary>
		/// 在审核页面 根据BusinessID查询生意单
		/// </summary>
		/// <returns></returns>
		public SqlDataReader GetBusinessByID(int nBusinessID)
		{
			SQLHelper obj = new SQLHelper();
			SqlDataReader objSDR=null;

			SqlParameter[] Params ={			
									 obj.CreateInParam("@BusinessID",SqlDbType.VarChar,20,nBusinessID)
									 };
			try
			{
				// Same pattern as the other lookups: one parameter, one procedure, and an open
				// reader returned.
				obj.RunProc("Pr_GetBusinessByID",Params,out objSDR);
			}
			catch(SqlException e)
			{
				throw new Exception(e.Message,e);
			}
			return objSDR;
		}
		/// <summary>
		/// 在诊所页面 根据PracticeID查询生意单
		/// </summary>
		public SqlDataReader GetBusinessByPracticeID(int nPracticeID)
		{
			SQLHelper obj = new SQLHelper();
			SqlDataReader objSDR=null;

			SqlParameter[] Params ={			
									 obj.CreateInParam("@PracticeID",SqlDbType.VarChar,20,nPracticeID)
									 };
			try
			{
				// Runs Pr_GetBusinessByPracticeID with the single @PracticeID parameter and
				// returns its reader as is.
				obj.RunProc("Pr_GetBusinessByPracticeID",Params,out objSDR);
			}
			catch(SqlException e)
			{
				throw new Exception(e.Message,e);
			}
			return objSDR;
		}
		/// <summary>
		/// 显示生意单
		/// </summary>
		public SqlDataReader GetBusinessAll()
		{
			SQLHelper obj = new SQLHelper();
			SqlDataReader objSDR=null;
			try
			{
				// Like GetBusiness but runs Pr_GetBusinessAll; which rows each returns is decided
				// inside the procedures.
				obj.RunProc("Pr_GetBusinessAll",out objSDR);
			}
			catch(SqlException e)
			{
				throw new Exception(e.Message,e);
			}
			return objSDR;
		}
		/// <summary>
		/// 显示生意单
		/// </summary>
		public SqlDataReader GetBusinessTwo(int nBusinessID)
		{
			SQLHelper obj = new SQLHelper();
			SqlDataReader objSDR=null;

			SqlParameter[] Params ={			
									obj.CreateInParam("@BusinessID",SqlDbType.Int,4,nBusinessID)
									};
			try
			{
				// Runs Pr_GetBusinessTwo for one @BusinessID and returns its open reader.
				obj.RunProc("Pr_GetBusinessTwo",Params,out objSDR);
			}
			catch(SqlException e)
			{
				throw new Exception(e.Message,e);
			}
			return objSDR;
		}
		/// <summary>
		/// Runs Pr_GetBusiness1 with no parameters and returns its open reader, following the same
		/// pattern as GetBusiness.
		/// </summary>
		public SqlDataReader GetBusiness1()
		{
			SQLHelper obj = new SQLHelper();
			SqlDataReader objSDR=null;
			try
			{
				obj.RunProc("Pr_GetBusiness1",out objSDR);
			}
			catch(SqlException e)
			{
				throw new Exception(e.Message,e);
			}
			return objSDR;
		}

		/// <summary>
		/// 删除编号为BusinessID的一条生意单
		/// </summary>
		public void DeleteBusiness(int nBusinessID)
		{
			SQLHelper obj = new SQLHelper();
			SqlParameter[] Params ={			
									
									obj.CreateInParam("@BusinessID",SqlDbType.Int,4,nBusinessID)
								};
			try
			{
				// The int that RunProc returns is dropped here, unlike in AddBusiness, so this
				// method gives the caller no result value.
				obj.RunProc("Pr_DeleteBusiness",Params);
			}
			catch(Exception e)
			{
				// Before rethrowing, the message is passed to SQLHelper.CreateErrorMsg; in this
				// class only the delete path does this.
				SQLHelper.CreateErrorMsg(e.Message);
				throw new Exception(e.Message,e);
			}
				
		}
		/// <summary>
		/// 审核
		/// </summary>
		public int UpDateShengHe(int nBusinessID,int nShengHe,int nUserID)
		{
			SQLHelper obj = new SQLHelper();
			// Three Int parameters carry the order ID, the new ShengHe value and the acting user
			// ID; the procedure's int result is returned unchanged.
			SqlParameter[] Params ={			
										obj.CreateInParam("@BusinessID",SqlDbType.Int,4,nBusinessID),
										obj.CreateInParam("@ShengHe",SqlDbType.Int,4,nShengHe),
										obj.CreateInParam("@UserID",SqlDbType.Int,4,nUserID)
									  };
			try
			{
				return obj.RunProc("Pr_UpDateShengHe",Params);
			}
			catch(Exception e)
			{
				throw new Exception(e.Message,e);
			}
		}
		/// <summary>
		/// 通过生意单序号查询生意单
		/// </summary>
		public SqlDataReader GetBusinessByBusinessID(int nBusinessID)
		{
			SQLHelper obj = new SQLHelper();
			SqlDataReader objSDR=null;

			SqlParameter[] Params ={			
									obj.CreateInParam("@BusinessID",SqlDbType.Int,4,nBusinessID)
									};
			try
			{
				// Looks up one order by its Int @BusinessID and returns the reader.
				obj.RunProc("Pr_GetBusinessByBusinessID",Params,out objSDR);
			}
			catch(SqlException e)
			{
				throw new Exception(e.Message,e);
			}
			return objSDR;
		}
		/// <summary>
		/// 通过诊所的名称查询生意单
		/// </summary>
		public SqlDataReader GetBusinessByPracticeName(string sPracticeName)
		{
			SQLHelper obj = new SQLHelper();
			SqlDataReader objSDR=null;

			SqlParameter[] Params ={			
									obj.CreateInParam("@PracticeName",SqlDbType.VarChar,200,sPracticeName)
									};
			try
			{
				// The name is sent as a VarChar of 200, matching the @PracticeName size in
				// AddBusiness.
				obj.RunProc("Pr_GetBusinessByPracticeName",Params,out objSDR);
			}
			catch(SqlException e)
			{
				throw new Exception(e.Message,e);
			}
			return objSDR;
		}
		/// <summary>
		/// 手机前台 点击 最新进度里面的任务标题，跳转到的页面。 显示生意单详细信息  其中薪水根据诊所提成金 和提成系数，计算出来。
		/// </summary>
		public SqlDataReader GetDetails(int nBusinessID)
		{
			SQLHelper obj = new SQLHelper();
			SqlDataReader objSDR=null;

			SqlParameter[] Params ={			
									obj.CreateInParam("@BusinessID",SqlDbType.Int,4,nBusinessID)
									};
			try
			{
				// Any salary calculation named in the summary happens inside Pr_GetDetails; this
				// method only passes the ID and returns the reader.
				obj.RunProc("Pr_GetDetails",Params,out objSDR);
			}
			catch(SqlException e)
			{
				throw new Exception(e.Message,e);
			}
			return objSDR;
		}
		/// <summary>
		/// 接单界面的ajax刷新部分（绑定与生意单完全一样的数据 唯一不同的地方是这里BankAgreement显示的是注意事项编号所对应的银行，和详细信息的数据有一点不同）
		/// </summary>
		public SqlDataReader GetBankShow(int nPayMentID)
		{
			SQLHelper obj = new SQLHelper();
			SqlDataReader objSDR=null;

			// This query is keyed by @PayMentID, not by a business ID as the other detail queries
			// in this class are.
			SqlParameter[] Params ={			
										obj.CreateInParam("@PayMentID",SqlDbType.Int,4,nPayMentID)
									};
			try
			{
				obj.RunProc("Pr_GetBankShow",Params,out objSDR);
			}
			catch(SqlException e)
			{
				throw new Exception(e.Message,e);
			}
			return objSDR;
		}

	}
