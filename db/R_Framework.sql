-- Schema of the framework's application-server services (sign-in policy, users' passwords,
-- record locks, pivot templates, upload error rows), in plain T-SQL for SQL Server.

-- The installation's sign-in settings, one row; with no row the policy is 'none'.
CREATE TABLE R_SECURITY_POLICY_PARAMETER (
    CSECURITY_AND_ACCOUNT_POLICY   VARCHAR(20)  NOT NULL,
    LCHOOSE_COMPANY_AT_LOGIN_PAGE  BIT          NOT NULL DEFAULT 0
)
GO

-- The account policy of a company: each L* flag switches a rule on, its I* column is the rule's
-- number (failed attempts, minutes, characters, days, passwords kept).
CREATE TABLE R_SECURITY_POLICY (
    CCOMPANY_ID                        VARCHAR(20)  NOT NULL PRIMARY KEY,
    LACCOUNT_LOCKOUT_THRESHOLD         BIT          NOT NULL DEFAULT 0,
    IACCOUNT_LOCKOUT_THRESHOLD         INT          NOT NULL DEFAULT 0,
    LRESET_ACCOUNT_LOCKOUT_THRESHOLD   BIT          NOT NULL DEFAULT 0,
    IRESET_ACCOUNT_LOCKOUT_THRESHOLD   INT          NOT NULL DEFAULT 0,
    LACCOUNT_LOCKOUT_DURATION          BIT          NOT NULL DEFAULT 0,
    IACCOUNT_LOCKOUT_DURATION          INT          NOT NULL DEFAULT 0,
    LMINIMUM_PASSWORD_LENGTH           BIT          NOT NULL DEFAULT 0,
    IMINIMUM_PASSWORD_LENGTH           INT          NOT NULL DEFAULT 0,
    LMINIMUM_PASSWORD_AGE              BIT          NOT NULL DEFAULT 0,
    IMINIMUM_PASSWORD_AGE              INT          NOT NULL DEFAULT 0,
    LENFORCE_PASSWORD_HISTORY          BIT          NOT NULL DEFAULT 0,
    IENFORCE_PASSWORD_HISTORY          INT          NOT NULL DEFAULT 0,
    LCOMPLEXITY                        BIT          NOT NULL DEFAULT 0,
    LINCLUDE_LETTER                    BIT          NOT NULL DEFAULT 0,
    LINCLUDE_UPPERCASE                 BIT          NOT NULL DEFAULT 0,
    LINCLUDE_LOWERCASE                 BIT          NOT NULL DEFAULT 0,
    LINCLUDE_NUMBER                    BIT          NOT NULL DEFAULT 0,
    LINCLUDE_SPECIAL_CHARACTER         BIT          NOT NULL DEFAULT 0,
    LCANNOT_CONTAIN_USER_ID            BIT          NOT NULL DEFAULT 0
)
GO

-- A user's sign-in to a company: the password hash (R_Utility.HashPassword), failed attempts,
-- lockout, and the password dates as yyyyMMdd (no last update: the password must be changed).
CREATE TABLE R_USER_LOGIN (
    CCOMPANY_ID             VARCHAR(20)   NOT NULL,
    CUSER_ID                VARCHAR(20)   NOT NULL,
    CPASSWORD               VARCHAR(100)  NOT NULL,
    NFAILED_ATTEMPT         INT           NOT NULL DEFAULT 0,
    DFAILED_ATTEMPT_DATE    DATETIME      NULL,
    DACCOUNT_LOCKOUT_DATE   DATETIME      NULL,
    CLAST_UPDATE_PASSWORD   VARCHAR(8)    NULL,
    CNEXT_UPDATE_PASSWORD   VARCHAR(8)    NULL,
    PRIMARY KEY (CCOMPANY_ID, CUSER_ID)
)
GO

-- Every password a user has set, newest last.
CREATE TABLE R_PASSWORD_HISTORY (
    CCOMPANY_ID    VARCHAR(20)   NOT NULL,
    CUSER_ID       VARCHAR(20)   NOT NULL,
    CPASSWORD      VARCHAR(100)  NOT NULL,
    DCREATE_DATE   DATETIME      NOT NULL
)
GO

-- Records locked for editing, by table and key value.
CREATE TABLE R_RECORD_LOCK (
    CCOMPANY_ID   VARCHAR(20)    NOT NULL,
    CTABLE_NAME   VARCHAR(100)   NOT NULL,
    CKEY_VALUE    NVARCHAR(400)  NOT NULL,
    CLOCK_BY      VARCHAR(20)    NOT NULL,
    DLOCK_DATE    DATETIME       NOT NULL,
    PRIMARY KEY (CCOMPANY_ID, CTABLE_NAME, CKEY_VALUE)
)
GO

-- Pivot layout templates of a program, per owner user ('SYSTEM' for the initial one).
CREATE TABLE R_PIVOT_TEMPLATE (
    CCOMPANY_ID          VARCHAR(20)     NOT NULL,
    CUSER_ID             VARCHAR(20)     NOT NULL,
    CPROGRAM_ID          VARCHAR(50)     NOT NULL,
    CTEMPLATE_ID         NVARCHAR(100)   NOT NULL,
    LTEMPLATE_BROADCAST  BIT             NOT NULL DEFAULT 0,
    OTEMPLATE_DATA       VARBINARY(MAX)  NULL,
    CUPDATE_BY           VARCHAR(20)     NULL,
    DUPDATE_DATE         DATETIME        NULL,
    PRIMARY KEY (CCOMPANY_ID, CUSER_ID, CPROGRAM_ID, CTEMPLATE_ID)
)
GO

-- Error rows of an upload process (numbered from 1), beside its R_UPLOAD_PROCESS_STATUS row.
CREATE TABLE R_UPLOAD_PROCESS_ERROR (
    CCOMPANY_ID      VARCHAR(20)     NOT NULL,
    CUSER_ID         VARCHAR(20)     NOT NULL,
    CKEY_GUID        VARCHAR(50)     NOT NULL,
    ISEQ_NO          INT             NOT NULL,
    CERROR_MESSAGE   NVARCHAR(MAX)   NULL,
    PRIMARY KEY (CCOMPANY_ID, CUSER_ID, CKEY_GUID, ISEQ_NO)
)
GO

-- Locks a record for the user unless another user holds it; returns the holder.
CREATE PROCEDURE RSP_R_LOCK
    @CCOMPANY_ID VARCHAR(20), @CTABLE_NAME VARCHAR(100), @CKEY_VALUE NVARCHAR(400), @CUSER_ID VARCHAR(20)
AS
BEGIN
    SET NOCOUNT ON
    IF NOT EXISTS (SELECT 1 FROM R_RECORD_LOCK
                    WHERE CCOMPANY_ID = @CCOMPANY_ID AND CTABLE_NAME = @CTABLE_NAME AND CKEY_VALUE = @CKEY_VALUE)
    BEGIN
        INSERT INTO R_RECORD_LOCK (CCOMPANY_ID, CTABLE_NAME, CKEY_VALUE, CLOCK_BY, DLOCK_DATE)
        VALUES (@CCOMPANY_ID, @CTABLE_NAME, @CKEY_VALUE, @CUSER_ID, GETDATE())
    END
    SELECT CLOCK_BY FROM R_RECORD_LOCK
     WHERE CCOMPANY_ID = @CCOMPANY_ID AND CTABLE_NAME = @CTABLE_NAME AND CKEY_VALUE = @CKEY_VALUE
END
GO
