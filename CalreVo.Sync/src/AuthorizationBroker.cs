using System;
using System.Collections.Generic;
using System.Threading;
using System.Threading.Tasks;
using Google.Apis.Auth.OAuth2;
using Google.Apis.Auth.OAuth2.Flows;
using Google.Apis.Util.Store;

internal class AuthorizationBroker : GoogleWebAuthorizationBroker
{
  /// <summary>
  /// Entry point: wraps the client secrets in a flow initializer and delegates; srcEmail serves
  /// both as the key for stored tokens and as the login hint shown on the consent page.
  /// </summary>
  public async static Task<UserCredential> AuthorizeWithLoginHintAsync(ClientSecrets clientSecrets,
      IEnumerable<string> scopes, string srcEmail, CancellationToken cancellationToken,
      IDataStore dataStore = null)
  {
    return await AuthorizeWithFlowAsync(new GoogleAuthorizationCodeFlow.Initializer
                                {
                                  ClientSecrets = clientSecrets
                                  }, scopes,
      srcEmail, cancellationToken, dataStore).ConfigureAwait(false);
  }

  private async static Task<UserCredential> AuthorizeWithFlowAsync(
      GoogleAuthorizationCodeFlow.Initializer initializer, IEnumerable<string> scopes,
      string srcEmail, CancellationToken cancellationToken, IDataStore dataStore = null)
  {
    initializer.Scopes = scopes;
    // Without a supplied store, tokens persist in a FileDataStore under the base broker's Folder,
    // so a later call with the same srcEmail can find them there instead of prompting again.
    initializer.DataStore = dataStore ?? new FileDataStore(GoogleWebAuthorizationBroker.Folder);
    // LocalServerCodeReceiver waits on a local listener for the browser redirect that carries the
    // authorization code.
    var installedApp = new AuthorizationCodeInstalledApp(
        new LoginHintCodeFlow(initializer, srcEmail), new LocalServerCodeReceiver());
    return await installedApp.AuthorizeAsync(srcEmail, cancellationToken).
        ConfigureAwait(false);
  }
}

internal class LoginHintCodeFlow : GoogleAuthorizationCodeFlow
{
  /// <summary>
  /// Set once from srcEmail and sent with every authorization URL this flow builds.
  /// </summary>
  private readonly string loginHint;

  public
  LoginHintCodeFlow(Initializer initializer, string srcEmail) : base(initializer)
  {
    loginHint = srcEmail;
  }

  public override Google.Apis.Auth.OAuth2.Requests.AuthorizationCodeRequestUrl
  CreateAuthorizationCodeRequest(string redirectUri)
  {
    // Builds the consent URL itself so that LoginHint is set; the scopes are joined into one
    // string with a separator from the string table.
    return new Google.Apis.Auth.OAuth2.Requests.GoogleAuthorizationCodeRequestUrl(
        new Uri(AuthorizationServerUrl))
    {
      ClientId = ClientSecrets.ClientId,
      Scope = string.Join(StringTable.sj(22462), Scopes),
      LoginHint = loginHint,
      RedirectUri = redirectUri
    };
  }

  public override Task RevokeTokenAsync(string userId, string token,
      CancellationToken taskCancellationToken)
  {
    // Adds no behaviour and only forwards to the base revoke.
    return base.RevokeTokenAsync(userId, token, taskCancellationToken);
  }
}
